''' <summary>
''' Each lookup scans its list in order and returns the first item whose UniqueID equals the given
''' ID. It returns Nothing when the list is Nothing or nothing matches.
''' </summary>
Public Class ECTClasslibUtils

    ''' <summary>
    ''' The converter's callers check the result only when choosing the default component material. In the
    ''' description loops, a Nothing result fails on ".Name".
    ''' </summary>
    Public Function FindMaterialByUniqueID(ByVal pECTClasslib As TORRODOR.ECTClasslib.ECTClasslib _
                                                 , ByVal pUniqueID As String) As TORRODOR.ECTClasslib.ECTMaterial
        Dim vECTMaterial As TORRODOR.ECTClasslib.ECTMaterial = Nothing

        ' Only the material list is tested for Nothing; pECTClasslib itself is read at once, so a
        ' Nothing library throws instead of returning Nothing.
        If pECTClasslib.ECTMaterials IsNot Nothing Then
            Dim lECTMaterial As TORRODOR.ECTClasslib.ECTMaterial
            For Each lECTMaterial In pECTClasslib.ECTMaterials
                ' Exit For keeps the earliest match: with IDs A, B, A in ECTMaterials and
                ' pUniqueID A, the item at index 0 is returned and the one at index 2 is never
                ' reached.
                If lECTMaterial.UniqueID = pUniqueID Then
                    vECTMaterial = lECTMaterial
                    Exit For
                End If
            Next
        End If
        Return vECTMaterial
    End Function

    ''' <summary>
    ''' Works like FindMaterialByUniqueID over ECTConstructions, with the same need for a library
    ''' that is not Nothing and the same preference for the earliest of duplicate IDs.
    ''' </summary>
    Public Function FindECTConstructionByUniqueID(ByVal pECTClasslib As TORRODOR.ECTClasslib.ECTClasslib _
                                                 , ByVal pUniqueID As String) As TORRODOR.ECTClasslib.ECTConstruction
        Dim vECTConstruction As TORRODOR.ECTClasslib.ECTConstruction = Nothing

        If pECTClasslib.ECTConstructions IsNot Nothing Then
            Dim lECTConstruction As TORRODOR.ECTClasslib.ECTConstruction
            For Each lECTConstruction In pECTClasslib.ECTConstructions
                If lECTConstruction.UniqueID = pUniqueID Then
                    vECTConstruction = lECTConstruction
                    Exit For
                End If
            Next
        End If
        Return vECTConstruction
    End Function

    ''' <summary>
    ''' The same scan over ECTWindowDoors; NewBuildingpartDlg adds a single window or door to each
    ''' part it makes.
    ''' </summary>
    Public Function FindECTWindowDoorByUniqueID(ByVal pECTClasslib As TORRODOR.ECTClasslib.ECTClasslib _
                                                 , ByVal pUniqueID As String) As TORRODOR.ECTClasslib.ECTWindowDoor
        Dim vECTWindowDoor As TORRODOR.ECTClasslib.ECTWindowDoor = Nothing

        If pECTClasslib.ECTWindowDoors IsNot Nothing Then
            Dim lECTWindowDoor As TORRODOR.ECTClasslib.ECTWindowDoor
            For Each lECTWindowDoor In pECTClasslib.ECTWindowDoors
                If lECTWindowDoor.UniqueID = pUniqueID Then
                    vECTWindowDoor = lECTWindowDoor
                    Exit For
                End If
            Next
        End If
        Return vECTWindowDoor
    End Function

    ''' <summary>
    ''' Unlike the other three, this search runs over an ECTGeometry rather than the library and
    ''' scans its ECTGeometryUnits; pECTGeometry itself must not be Nothing, since only its unit
    ''' list is tested.
    ''' </summary>
    Public Function FindECTGeometryZoneByUniqueID(ByVal pECTGeometry As TORRODOR.ECTClasslib.ECTGeometry _
                                               , ByVal pUniqueID As String) As TORRODOR.ECTClasslib.ECTGeometryUnit
        Dim vECTGeometryZone As TORRODOR.ECTClasslib.ECTGeometryUnit = Nothing

        If pECTGeometry.ECTGeometryUnits IsNot Nothing Then
            Dim lECTGeometryZone As TORRODOR.ECTClasslib.ECTGeometryUnit
            For Each lECTGeometryZone In pECTGeometry.ECTGeometryUnits
                If lECTGeometryZone.UniqueID = pUniqueID Then
                    vECTGeometryZone = lECTGeometryZone
                    Exit For
                End If
            Next
        End If
        Return vECTGeometryZone

    End Function

End Class
