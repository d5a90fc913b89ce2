Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports TORRODOR.ECTBuildingpartsGUI
Imports TORRODOR.ECTClasslib
Imports Xunit

Public Class CatalogueTests

    ''' <summary>
    ''' Returns Nothing when the path selects no node, which lets a test assert that an element is
    ''' absent rather than empty.
    ''' </summary>
    Private Shared Function XPathValue(ByVal pXml As String, ByVal pPath As String) As String
        Dim mNode As XPathNavigator = New XPathDocument(New StringReader(pXml)).CreateNavigator().SelectSingleNode(pPath)
        Return If(mNode Is Nothing, Nothing, mNode.Value)
    End Function

    ''' <summary>
    ''' Writes a part file the way the main window does: the part's XML under its name.
    ''' </summary>
    Private Shared Sub WritePart(ByVal pDir As String, ByVal pPart As TORRODOR.ECTClasslib.ECTClasslib, ByVal pName As String)
        File.WriteAllText(Path.Combine(pDir, pName & ".xml"), pPart.Serialize())
    End Sub

    ''' <summary>
    ''' Builds a library with one material, Brick, and one external wall whose single 0.3 layer
    ''' points to that material by its UniqueID, so the layer and the material stay linked when
    ''' serialised.
    ''' </summary>
    Private Shared Function NewWall(ByVal pName As String) As TORRODOR.ECTClasslib.ECTClasslib
        Dim mPart As New TORRODOR.ECTClasslib.ECTClasslib()
        Dim mBrick As New ECTMaterial() With {.Name = "Brick"}
        mPart.AddECTMaterial(mBrick)
        Dim mWall As New ECTConstruction() With {.Name = pName, .CounstructionType = ENUMConstructionType.EXTERNAL_WALL}
        mWall.Addons.AddLayer(New ECTConstructionAddonsLayer() With {.Name = "Brick", .Thickness = 0.3F,
            .Materials = {New ECTConstructionAddonsLayersMaterial() With {.MaterialUniqueID = mBrick.UniqueID}}})
        mWall.Addons.Physics.u = 0.95F
        mPart.AddECTConstruction(mWall)
        Return mPart
    End Function

    <Fact>
    Public Sub CatalogueListsThePartsOfTheProjectFolderByTypeAndHandsTheirXml()
        ' A fresh random folder keeps runs apart, and the Finally block deletes it recursively
        ' even when an assertion fails.
        Dim mDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(mDir)
        Try
            WritePart(mDir, NewWall("Brick wall"), "Brick wall")
            Dim mWindowPart As New TORRODOR.ECTClasslib.ECTClasslib()
            mWindowPart.AddECTWindowDoor(New ECTWindowDoor() With {.Name = "Wood window", .WindowDoorType = ENUMWindowDoorType.EXTERNALWINDOW})
            WritePart(mDir, mWindowPart, "Wood window")
            ' An XML file that holds no part; the tree assertion below expects only two type
            ' nodes, so this file must not be listed.
            File.WriteAllText(Path.Combine(mDir, "layout.xml"), "<Layout />")

            Using mForm As New Form()
                Dim mCatalogue As New BTCatalogueCntrl()
                Dim mInfo As New BtCatalogueInfoCntrl()
                mForm.Controls.Add(mCatalogue)
                mForm.Controls.Add(mInfo)
                mForm.Show()
                Dim mSelected As BTCatalogueLeaf = Nothing
                ' The test wires selection to the info control itself, so the info text depends
                ' only on what GetInfoContainer returns for the chosen leaf.
                AddHandler mCatalogue.BtSelected, Sub(pLeaf As BTCatalogueLeaf)
                                                      mSelected = pLeaf
                                                      mInfo.InfoContainer = pLeaf.GetInfoContainer()
                                                  End Sub
                mCatalogue.Init(New ECTBuildingpartsSession(mDir, mDir & Path.DirectorySeparatorChar, mDir))

                Dim mTree As TreeView = mCatalogue.Controls.OfType(Of TreeView)().Single()
                ' The expected order is Windows before Walls, so a change in how type nodes are
                ' ordered fails this assertion.
                Assert.Equal({"Windows", "Walls"}, mTree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
                Dim mWindow As BTCatalogueLeaf = mTree.Nodes(0).Nodes.Cast(Of BTCatalogueLeaf)().Single()
                Dim mWall As BTCatalogueLeaf = mTree.Nodes(1).Nodes.Cast(Of BTCatalogueLeaf)().Single()
                Assert.Equal("Wood window", mWindow.Text)
                Assert.Equal("EXTERNALWINDOW", XPathValue(mWindow.Xml, "/ECTClasslib/ECTWindowDoors/Item/WindowDoorType"))
                ' The leaf must hand over the file text exactly as written, not a re-serialised
                ' copy.
                Assert.Equal(File.ReadAllText(Path.Combine(mDir, "Brick wall.xml")), mWall.Xml)
                Assert.Equal("EXTERNAL_WALL", XPathValue(mWall.Xml, "/ECTClasslib/ECTConstructions/Item/CounstructionType"))

                ' Setting SelectedNode must raise BtSelected synchronously; the next assertion
                ' checks that the handler saw this very leaf.
                mTree.SelectedNode = mWall
                Assert.Same(mWall, mSelected)
                Dim mText As String = mInfo.Controls(0).Text
                Assert.Contains("Brick wall", mText)
                Assert.Contains("EXTERNAL_WALL", mText)
                ' Searching only after "Layers" makes sure Brick shows up in the layer listing and
                ' does not just match the name "Brick wall".
                Assert.Contains("Brick", mText.Substring(mText.IndexOf("Layers")))
                ' Formatting with the current culture matches the info text whether that culture
                ' uses a point or a comma, e.g. "0.95" or "0,95".
                Assert.Contains((0.95F).ToString("0.00"), mText)
                ' Clearing the container must also clear the displayed text.
                mInfo.InfoContainer = Nothing
                Assert.Equal("", mInfo.Controls(0).Text)

                ' A part the main window writes later shows after Refresh.
                WritePart(mDir, NewWall("Stone wall"), "Stone wall")
                mCatalogue.Refresh()
                ' Refresh must pick up files added after Init, and the walls must be listed by
                ' name, so Brick wall comes before Stone wall.
                Assert.Equal({"Brick wall", "Stone wall"}, mTree.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
            End Using
        Finally
            Directory.Delete(mDir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the part editor as the main window does; pFill fills the open dialog and presses a button.
    ''' </summary>
    Private Shared Function RunEditor(ByVal pType As TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType, ByVal pFill As Action(Of Form)) As TORRODOR.ECTClasslib.ECTClasslib
        ' The handler is declared before it is assigned so that the lambda can unhook itself by
        ' name.
        Dim mOnIdle As EventHandler = Nothing
        mOnIdle = Sub(s, e)
                      ' NewBuildingpart does not return while its dialog is open, so the dialog is
                      ' found from Idle events. Each event checks for a visible form named
                      ' NewBuildingpartDlg and returns until one exists.
                      Dim mDlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "NewBuildingpartDlg" AndAlso f.Visible)
                      If mDlg Is Nothing Then Return
                      ' The handler is removed before pFill runs, so the fill and the button press
                      ' happen once even though Idle keeps firing.
                      RemoveHandler Application.Idle, mOnIdle
                      pFill(mDlg)
                  End Sub
        AddHandler Application.Idle, mOnIdle
        Dim mPart As New TORRODOR.ECTClasslib.ECTClasslib()
        Try
            TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.NewBuildingpart(Nothing, pType, mPart)
        Finally
            ' This also unhooks the handler when the dialog never appeared. Removing a handler
            ' that is already gone does nothing.
            RemoveHandler Application.Idle, mOnIdle
        End Try
        Return mPart
    End Function

    Private Shared Sub Press(ByVal pDlg As Form, ByVal pButton As String)
        ' Searches nested controls too and takes the first match; a missing name throws instead of
        ' failing quietly.
        CType(pDlg.Controls.Find(pButton, True)(0), Button).PerformClick()
    End Sub

    Private Shared Sub SetText(ByVal pDlg As Form, ByVal pBox As String, ByVal pText As String)
        pDlg.Controls.Find(pBox, True)(0).Text = pText
    End Sub

    <Fact>
    Public Sub NewPartFromTheEditorIsALibraryPartThatSerialises()
        Dim mWall As TORRODOR.ECTClasslib.ECTClasslib = RunEditor(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_WALL,
            Sub(pDlg)
                SetText(pDlg, "tbName", "Insulated brick")
                Dim mLayers As DataGridView = CType(pDlg.Controls.Find("dgvLayers", True)(0), DataGridView)
                ' The conductivity "0,5" uses a comma while the others use a point. The expected U
                ' only holds if the editor reads it as 0.5: 0.13 + 0.5 + 2.5 + 0.04 = 3.17, so U
                ' is about 0.315.
                mLayers.Rows.Add("Brick", "0.25", "0,5")
                mLayers.Rows.Add("EPS", "0.10", "0.04")
                Press(pDlg, "btOK")
            End Sub)
        ' After OK, ECTMaterials is set; the Cancel case below shows it staying Nothing.
        Assert.NotNull(mWall.ECTMaterials)
        Dim mXml As String = mWall.Serialize()
        Dim mLoaded As TORRODOR.ECTClasslib.ECTClasslib = TORRODOR.ECTClasslib.ECTClasslib.Deserialize(mXml)
        Dim mCon As ECTConstruction = mLoaded.ECTConstructions.Single()
        Assert.Equal("Insulated brick", mCon.Name)
        Assert.Equal(ENUMConstructionType.EXTERNAL_WALL, mCon.CounstructionType)
        ' Each layer's first material ID is matched back to a material name after the round trip,
        ' which checks both the layer order and that the IDs still resolve.
        Assert.Equal({"Brick", "EPS"}, mCon.Addons.Layers.Select(Function(l) mLoaded.ECTMaterials.Single(Function(m) m.UniqueID = l.Materials(0).MaterialUniqueID).Name).ToArray())
        ' U = 1 / (0.13 + 0.25/0.5 + 0.10/0.04 + 0.04)
        Assert.Equal(1 / 3.17, CDbl(XPathValue(mXml, "/ECTClasslib/ECTConstructions/Item/Addons/Physics/u")), 3)

        Dim mWindow As TORRODOR.ECTClasslib.ECTClasslib = RunEditor(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_WINDOW,
            Sub(pDlg)
                SetText(pDlg, "tbName", "Triple glazed")
                SetText(pDlg, "tbWidth", "1.2")
                SetText(pDlg, "tbHeight", "1.4")
                SetText(pDlg, "tbU", "0.8")
                SetText(pDlg, "tbG", "0.5")
                Press(pDlg, "btOK")
            End Sub)
        Assert.NotNull(mWindow.ECTMaterials)
        mXml = mWindow.Serialize()
        ' A window part must serialise without any ECTConstructions element, not even an empty
        ' one.
        Assert.Null(XPathValue(mXml, "/ECTClasslib/ECTConstructions"))
        Assert.Equal("EXTERNALWINDOW", XPathValue(mXml, "/ECTClasslib/ECTWindowDoors/Item/WindowDoorType"))
        Assert.Equal("Triple glazed", XPathValue(mXml, "/ECTClasslib/ECTWindowDoors/Item/Name"))
        ' Compared to three decimals, so float noise from text parsing and serialising does not
        ' matter.
        Assert.Equal(1.4, CDbl(XPathValue(mXml, "/ECTClasslib/ECTWindowDoors/Item/Addons/Body/Height")), 3)
        Assert.Equal(0.8, CDbl(XPathValue(mXml, "/ECTClasslib/ECTWindowDoors/Item/Addons/Physics/u")), 3)

        ' Cancel leaves ECTMaterials Nothing, which the main window takes for an abort.
        Dim mCancelled As TORRODOR.ECTClasslib.ECTClasslib = RunEditor(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_ROOF,
            Sub(pDlg)
                SetText(pDlg, "tbName", "Roof")
                Press(pDlg, "btCancel")
            End Sub)
        Assert.Null(mCancelled.ECTMaterials)
    End Sub

End Class
