''' <summary>
''' Lists the building parts of a session's project folder, grouped by type. Selecting a part
''' raises BtSelected; dragging a part drags its XML as a string.
''' </summary>
Public Class BTCatalogueCntrl
    Inherits UserControl

    ''' <summary>
    ''' Raised only for part nodes; selecting a group node raises nothing, because its node is no
    ''' BTCatalogueLeaf.
    ''' </summary>
    Public Event BtSelected(ByVal Bt As BTCatalogueLeaf)

    Private WithEvents tvParts As TreeView
    Private _session As ECTBuildingpartsSession

    ''' <summary>
    ''' LoadParts builds one group per key, labelled with its text, so a part type absent from this
    ''' table never appears in the tree.
    ''' </summary>
    Private Shared ReadOnly GroupTexts As New Dictionary(Of ECTBuildingpartsGUI.BuildingpartType, String) From {
        {ECTBuildingpartsGUI.BuildingpartType.BT_WINDOW, "Windows"},
        {ECTBuildingpartsGUI.BuildingpartType.BT_DOOR, "Doors"},
        {ECTBuildingpartsGUI.BuildingpartType.BT_WALL, "Walls"},
        {ECTBuildingpartsGUI.BuildingpartType.BT_FLOOR, "Floors"},
        {ECTBuildingpartsGUI.BuildingpartType.BT_SLAB, "Slabs"},
        {ECTBuildingpartsGUI.BuildingpartType.BT_ROOF, "Roofs"}}

    Public Sub New()
        tvParts = New TreeView()
        tvParts.Name = "tvParts"
        tvParts.Dock = DockStyle.Fill
        tvParts.HideSelection = False
        Controls.Add(tvParts)
    End Sub

    ''' <summary>
    ''' Until this is called, _session is Nothing and LoadParts leaves the tree empty; calling it
    ''' again loads the new session's folder.
    ''' </summary>
    Public Sub Init(ByVal pSession As ECTBuildingpartsSession)
        _session = pSession
        LoadParts()
    End Sub

    ''' <summary>
    ''' Reads the project folder again, then repaints.
    ''' </summary>
    Public Overrides Sub Refresh()
        LoadParts()
        MyBase.Refresh()
    End Sub

    Private Sub LoadParts()
        Dim lLeaves As New List(Of BTCatalogueLeaf)
        ' A missing session or folder gives an empty tree rather than an error; files that are no
        ' part come back as Nothing and are skipped.
        If _session IsNot Nothing AndAlso Directory.Exists(_session.ProjectDir) Then
            ' Sorted by path, so the parts within a group appear in file-name order.
            For Each lFile As String In Directory.GetFiles(_session.ProjectDir, "*.xml").OrderBy(Function(f) f)
                Dim lLeaf As BTCatalogueLeaf = BTCatalogueLeaf.FromFile(lFile)
                If lLeaf IsNot Nothing Then lLeaves.Add(lLeaf)
            Next
        End If

        ' The tree is rebuilt from scratch: Clear drops the old nodes so Refresh never duplicates
        ' them, and BeginUpdate holds repainting until EndUpdate.
        tvParts.BeginUpdate()
        tvParts.Nodes.Clear()
        For Each lType As ECTBuildingpartsGUI.BuildingpartType In GroupTexts.Keys
            Dim lOfType As BTCatalogueLeaf() = lLeaves.Where(Function(l) l.PartType = lType).ToArray()
            If lOfType.Length > 0 Then
                ' A group node gets the enum name as key, e.g. "BT_WALL", and the label as text,
                ' e.g. "Walls"; empty groups are not added.
                tvParts.Nodes.Add(lType.ToString(), GroupTexts(lType)).Nodes.AddRange(lOfType)
            End If
        Next
        tvParts.ExpandAll()
        tvParts.EndUpdate()
    End Sub

    Private Sub tvParts_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvParts.AfterSelect
        Dim lLeaf As BTCatalogueLeaf = TryCast(e.Node, BTCatalogueLeaf)
        If lLeaf IsNot Nothing Then RaiseEvent BtSelected(lLeaf)
    End Sub

    Private Sub tvParts_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvParts.ItemDrag
        Dim lLeaf As BTCatalogueLeaf = TryCast(e.Item, BTCatalogueLeaf)
        If lLeaf IsNot Nothing Then tvParts.DoDragDrop(lLeaf.Xml, DragDropEffects.Copy)
    End Sub

End Class
