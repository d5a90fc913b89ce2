Imports System.Runtime.InteropServices
Imports TORRODOR.ECTClasslib

''' <summary>
''' The part editor of the catalogue and the part types it knows.
''' </summary>
Public NotInheritable Class ECTBuildingpartsGUI

    Public Enum BuildingpartType
        BT_WINDOW
        BT_DOOR
        BT_WALL
        BT_FLOOR
        BT_SLAB
        BT_ROOF
    End Enum

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Opens the editor for a new part of the given type. OK hands back the new part; Cancel hands
    ''' back an empty library, whose ECTMaterials stays Nothing.
    ''' </summary>
    Public Shared Sub NewBuildingpart(ByVal pSession As ECTBuildingpartsSession, ByVal pType As BuildingpartType, <Out()> ByRef pECTClasslib As TORRODOR.ECTClasslib.ECTClasslib)
        Using lDlg As New NewBuildingpartDlg(pType)
            If lDlg.ShowDialog() = DialogResult.OK Then
                pECTClasslib = lDlg.Buildingpart
            Else
                pECTClasslib = New TORRODOR.ECTClasslib.ECTClasslib()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The type of a part file: that of its first construction, else of its first window or door.
    ''' </summary>
    Friend Shared Function GetBuildingpartType(ByVal pPart As TORRODOR.ECTClasslib.ECTClasslib) As BuildingpartType
        If pPart.ECTConstructions IsNot Nothing AndAlso pPart.ECTConstructions.Length > 0 Then
            Select Case pPart.ECTConstructions(0).CounstructionType
                Case ENUMConstructionType.ROOF, ENUMConstructionType.ROOF_REAR_VENTILATED
                    Return BuildingpartType.BT_ROOF
                Case ENUMConstructionType.GROUND_FLOOR
                    Return BuildingpartType.BT_FLOOR
                Case ENUMConstructionType.INTERMEDIATE_FLOOR_NO_HEATFLOW, ENUMConstructionType.INTERMEDIATE_FLOOR_HEATFLOW_UPWARDS,
                     ENUMConstructionType.INTERMEDIATE_FLOOR_HEATFLOW_DOWNWARDS, ENUMConstructionType.SLAB_OVER_THOROUGHFARE
                    Return BuildingpartType.BT_SLAB
                Case Else
                    Return BuildingpartType.BT_WALL
            End Select
        End If
        Select Case pPart.ECTWindowDoors(0).WindowDoorType
            Case ENUMWindowDoorType.EXTERNALDOOR, ENUMWindowDoorType.INTERNALDOOR
                Return BuildingpartType.BT_DOOR
            Case Else
                Return BuildingpartType.BT_WINDOW
        End Select
    End Function

    ''' <summary>
    ''' The construction type a new part of the given type gets.
    ''' </summary>
    Friend Shared Function GetConstructionType(ByVal pType As BuildingpartType) As ENUMConstructionType
        Select Case pType
            Case BuildingpartType.BT_ROOF
                Return ENUMConstructionType.ROOF
            Case BuildingpartType.BT_FLOOR
                Return ENUMConstructionType.GROUND_FLOOR
            Case BuildingpartType.BT_SLAB
                Return ENUMConstructionType.INTERMEDIATE_FLOOR_HEATFLOW_UPWARDS
            Case Else
                Return ENUMConstructionType.EXTERNAL_WALL
        End Select
    End Function

    ''' <summary>
    ''' Surface resistances inside and outside (m²K/W, EN ISO 6946) by the direction of the heat
    ''' flow; a side against the earth has none, a side against a heated room the inner one.
    ''' </summary>
    Friend Shared Sub GetSurfaceResistances(ByVal pType As ENUMConstructionType, ByRef pRsi As Single, ByRef pRse As Single)
        Select Case pType
            Case ENUMConstructionType.ROOF, ENUMConstructionType.ROOF_REAR_VENTILATED, ENUMConstructionType.INTERMEDIATE_FLOOR_HEATFLOW_UPWARDS
                pRsi = 0.1F : pRse = 0.04F
            Case ENUMConstructionType.GROUND_FLOOR
                pRsi = 0.17F : pRse = 0
            Case ENUMConstructionType.INTERMEDIATE_FLOOR_HEATFLOW_DOWNWARDS, ENUMConstructionType.SLAB_OVER_THOROUGHFARE
                pRsi = 0.17F : pRse = 0.04F
            Case ENUMConstructionType.INTERMEDIATE_FLOOR_NO_HEATFLOW
                pRsi = 0.1F : pRse = 0.1F
            Case ENUMConstructionType.INTERNAL_WALL
                pRsi = 0.13F : pRse = 0.13F
            Case ENUMConstructionType.EXTERNAL_WALL_TO_EARTH
                pRsi = 0.13F : pRse = 0
            Case Else
                pRsi = 0.13F : pRse = 0.04F
        End Select
    End Sub

End Class
