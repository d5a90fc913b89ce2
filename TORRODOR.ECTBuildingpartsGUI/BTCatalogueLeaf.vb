''' <summary>
''' One building part of the catalogue: a node of its tree, holding the part file's XML and the
''' part as TORRODOR.ECTClasslib reads it.
''' </summary>
Public Class BTCatalogueLeaf
    Inherits TreeNode

    ''' <summary>
    ''' The part file's text, handed on unchanged as the drag data.
    ''' </summary>
    Public ReadOnly Property Xml As String
    Friend ReadOnly Property Part As TORRODOR.ECTClasslib.ECTClasslib
    Friend ReadOnly Property PartType As ECTBuildingpartsGUI.BuildingpartType

    Private Sub New(ByVal pXml As String, ByVal pPart As TORRODOR.ECTClasslib.ECTClasslib, ByVal pName As String)
        MyBase.New(pName)
        Xml = pXml
        Part = pPart
        PartType = ECTBuildingpartsGUI.GetBuildingpartType(pPart)
    End Sub

    ''' <summary>
    ''' Reads a part file. Nothing when the file is no part: not the library's XML, or holding
    ''' neither a construction nor a window or door.
    ''' </summary>
    Friend Shared Function FromFile(ByVal pFileName As String) As BTCatalogueLeaf
        Dim lXml As String = File.ReadAllText(pFileName)
        Dim lPart As TORRODOR.ECTClasslib.ECTClasslib = Nothing
        If Not TORRODOR.ECTClasslib.ECTClasslib.Deserialize(lXml, lPart) Then Return Nothing
        If lPart.ECTConstructions IsNot Nothing AndAlso lPart.ECTConstructions.Length > 0 Then
            Return New BTCatalogueLeaf(lXml, lPart, lPart.ECTConstructions(0).Name)
        End If
        If lPart.ECTWindowDoors IsNot Nothing AndAlso lPart.ECTWindowDoors.Length > 0 Then
            Return New BTCatalogueLeaf(lXml, lPart, lPart.ECTWindowDoors(0).Name)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' What the details control shows of this part.
    ''' </summary>
    Public Function GetInfoContainer() As TORRODOR.ECTClasslib.ECTClasslib
        Return Part
    End Function

End Class
