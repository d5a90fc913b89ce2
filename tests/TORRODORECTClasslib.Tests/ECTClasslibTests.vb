Imports System.IO
Imports TORRODOR.ECTClasslib
Imports Xunit

Public Class ECTClasslibTests

    Private Shared Function NewMaterial(ByVal pName As String) As ECTMaterial
        Return New ECTMaterial() With {.Name = pName}
    End Function

    ''' <summary>
    ''' Unlike the converter tests' helper, this one needs a material and does not attach the layer
    ''' to any construction.
    ''' </summary>
    Private Shared Function NewLayer(ByVal pThickness As Single, ByVal pMaterial As ECTMaterial) As ECTConstructionAddonsLayer
        Dim mLayer As New ECTConstructionAddonsLayer() With {.Thickness = pThickness}
        mLayer.AddMaterial(New ECTConstructionAddonsLayersMaterial() With {.MaterialUniqueID = pMaterial.UniqueID})
        Return mLayer
    End Function

    <Fact>
    Public Sub LibrarySavedToXmlLoadsBackWithItsLinks()
        Dim mLib As New ECTClasslib()
        Dim mBrick As ECTMaterial = NewMaterial("Brick")
        mLib.AddECTMaterial(mBrick)
        Dim mWall As New ECTConstruction() With {.Name = "Outer wall", .CounstructionType = ENUMConstructionType.ROOF}
        Dim mLayer As ECTConstructionAddonsLayer = NewLayer(0.25F, mBrick)
        ' With height 0.12, base length 2 and count 3, the loaded AreaTotal is asserted to be
        ' 0.36.
        mLayer.AddCutToFallArea(New ECTConstructionAddonsLayersCutToFallArea() With {.Typ = ENUMCutToFallAreaType.B, .HeightOfShapeElement = 0.12F, .BaseLengthOfShapeElement = 2, .Count = 3})
        mWall.Addons.AddLayer(mLayer)
        mLib.AddECTConstruction(mWall)
        Dim mWindow As New ECTWindowDoor() With {.Name = "Window"}
        mLib.AddECTWindowDoor(mWindow)
        Dim mGeometry As New ECTGeometry() With {.Name = "House"}
        ' The area points to the wall only through its UniqueID; the Construction object is read
        ' back after loading.
        Dim mArea As New ECTGeometryArea() With {.Name = "North", .ECTConstructionUniqueID = mWall.UniqueID}
        mArea.AddWindowDoor(New ECTGeometryAreaWindowDoor() With {.ECTWindowDoorUniqueID = mWindow.UniqueID, .Count = 2})
        mGeometry.AddECTGeometryArea(mArea)
        mLib.AddECTGeometry(mGeometry)

        ' A GUID file name in the temp folder keeps parallel runs apart, and Finally deletes it
        ' even when an assert fails.
        Dim mFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".xml")
        Try
            mLib.SaveToFile(mFile)
            Dim mLoaded As ECTClasslib = ECTClasslib.LoadFromFile(mFile)
            ' SetReferences runs before Construction and WindowDoor are read below, since the file
            ' stores only IDs.
            mLoaded.SetReferences()

            Assert.Equal(ENUMConstructionType.ROOF, mLoaded.ECTConstructions.Single().CounstructionType)
            Assert.Equal("Brick", mLoaded.ECTMaterials.Single().Name)
            Dim mLoadedLayer As ECTConstructionAddonsLayer = mLoaded.ECTConstructions.Single().Addons.Layers.Single()
            Assert.Equal(0.25F, mLoadedLayer.Thickness)
            Assert.Equal(mBrick.UniqueID, mLoadedLayer.Materials.Single().MaterialUniqueID)
            Assert.Equal(0.12F, mLoadedLayer.CutToFallAreas.Single().HeightOfShapeElement)
            Assert.Equal(0.36F, mLoadedLayer.CutToFallAreas.Single().AreaTotal, 5)
            Dim mLoadedArea As ECTGeometryArea = mLoaded.ECTGeometries.Single().ECTGeometryAreas.Single()
            Assert.Equal("Outer wall", mLoadedArea.Construction.Name)
            Assert.Equal("Window", mLoadedArea.WindowsDoors.Single().WindowDoor.Name)
            ' The loaded geometry holds exactly one unit with this fixed ID, although the test
            ' never added a unit.
            Assert.Equal("ECTGEOMETRYUNIT_AUSSEN_UNIQUEID", mLoaded.ECTGeometries.Single().ECTGeometryUnits.Single().UniqueID)

            Dim mFailure As Exception = Nothing
            ' This overload reports failure by returning False and handing the exception out,
            ' rather than throwing.
            Assert.False(ECTClasslib.LoadFromFile(mFile & ".missing", Nothing, mFailure))
            Assert.IsType(Of FileNotFoundException)(mFailure)
        Finally
            File.Delete(mFile)
        End Try
    End Sub

    <Fact>
    Public Sub MergingLibrariesKeepsTheNewestEditPerUniqueID()
        Dim mOld As ECTMaterial = NewMaterial("Brick old")
        Dim mNew As ECTMaterial = NewMaterial("Brick new")
        ' All three Brick versions share one UniqueID: mNew is one day newer than mOld, and mStale
        ' one day older.
        mNew.UniqueID = mOld.UniqueID
        mNew.DateChanged = mOld.DateChanged.AddDays(1)
        Dim mStale As ECTMaterial = NewMaterial("Brick stale")
        mStale.UniqueID = mOld.UniqueID
        mStale.DateChanged = mOld.DateChanged.AddDays(-1)

        Dim mTarget As New ECTClasslib()
        mTarget.AddECTMaterial(mOld)
        mTarget.AddECTConstruction(New ECTConstruction() With {.Name = "Wall"})
        Dim mSource As New ECTClasslib()
        mSource.AddECTMaterial(mNew)
        mSource.AddECTMaterial(NewMaterial("Plaster"))
        mSource.AddECTConstruction(New ECTConstruction() With {.Name = "Roof"})

        ' After the merge, Brick new takes the old entry's first place and Plaster is appended.
        ' The two constructions have different IDs, so both are kept as Wall, Roof.
        mTarget.AddECTClasslib(mSource)
        Assert.Equal({"Brick new", "Plaster"}, mTarget.ECTMaterials.Select(Function(m) m.Name))
        Assert.Equal({"Wall", "Roof"}, mTarget.ECTConstructions.Select(Function(c) c.Name))

        ' Adding an older edit with the same UniqueID leaves the newer entry in place.
        mTarget.AddECTMaterial(mStale)
        Assert.Equal("Brick new", mTarget.ECTMaterials(0).Name)
    End Sub

    <Fact>
    Public Sub WindowPolygonsFollowTheGlassRatio()
        Dim mWindow As New ECTWindowDoor()
        With mWindow.Addons.Body
            .InputType = ENUMInputType.Direkt
            .Width = 1.23F
            .Height = 1.48F
            .Glasratio = 0.7F
            .VerticalWindowbarCount = 1
            .VerticalWindowbarWidth = 0.03F
        End With
        ' FrameWidth and the body polygons are only derived when UpdateRectangleBody is called
        ' after the inputs are set.
        mWindow.UpdateRectangleBody()

        Dim mBody As ECTWindowDoorAddonsBody = mWindow.Addons.Body
        Assert.Equal(0.1101F, mBody.FrameWidth, 3)
        ' 4 frame pieces, 2 panes, 1 vertical bar piece
        Assert.Equal(7, mBody.Materials.Length)
        Dim mGlass As Single = 0
        ' The materials come in a fixed order: four frame pieces, then two panes, then the bar.
        ' Each area is the X span from point 0 to point 1 times the Y span from point 1 to point
        ' 2.
        For Each mPane As ECTWindowDoorAddonsBodyMaterial In mBody.Materials.Skip(4).Take(2)
            mGlass += (mPane.Polygon(1).X - mPane.Polygon(0).X) * (mPane.Polygon(2).Y - mPane.Polygon(1).Y)
        Next
        Dim mBar As ECTWindowDoorAddonsBodyMaterial = mBody.Materials(6)
        ' The bar sits inside the opening, so panes plus bar must make up 0.7 of the full 1.23 by
        ' 1.48.
        Assert.Equal(0.7F, (mGlass + (mBar.Polygon(1).X - mBar.Polygon(0).X) * (mBar.Polygon(2).Y - mBar.Polygon(1).Y)) / (1.23F * 1.48F), 3)
    End Sub

    <Fact>
    Public Sub TextureChoiceReadsTexFilesAndFitsTheSurface()
        Dim mFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(mFolder)
        Try
            ' Each [Texture n] section gives a render type, a file or colour, propx/propy, an
            ' optional Rot and a TextureType.
            File.WriteAllLines(Path.Combine(mFolder, "brick.tex"), {
                "[System]", "Version=1", "Name=Brick", "DisplayName=Brick wall",
                "[Texture 1]", "TextureRenderType=1", "TextureFile=$$TEXTUREPATH$$/brick_wide.png", "propx=4", "propy=1", "Rot=UNI", "TextureType=SCHEMA",
                "[Texture 2]", "TextureRenderType=1", "TextureFile=$$TEXTUREPATH$$/brick_square.png", "propx=1", "propy=1", "Rot=H", "TextureType=SCHEMA",
                "[Texture 3]", "TextureRenderType=6", "TextureColor=255", "propx=1", "propy=1", "TextureType=3D_FRONT"})
            File.WriteAllLines(Path.Combine(mFolder, "old.tex"), {"[System]", "Version=2", "Name=Old"})
            ' This copy has the same content and Name=Brick; the asserts below hold whichever of
            ' the two files is read.
            File.Copy(Path.Combine(mFolder, "brick.tex"), Path.Combine(mFolder, "brick copy.tex"))
            Dim mGlobals As New ECTClasslibGlobals()
            ' The $$TEXTUREPATH$$ placeholder inside TextureFile is replaced by this folder, and
            ' the slash after it is kept as written.
            mGlobals.DefinedPaths("$$TEXTUREPATH$$") = mFolder
            Dim mTextures As New gGlobalTexturesC(mGlobals)
            Dim mFile As String = Nothing
            Dim mRenderType As gGlobalTexturesC.gGlobalTextureRenderTypeENUM
            Dim mWidth, mHeight As Short

            ' Names match regardless of case. Rot H on a 2 by 1.8 surface picks the Rot=H texture.
            mTextures.DecideTexture("BRICK", gGlobalTexturesC.gGlobalTextureTypeNUM.gGlobalTextureTypSchema, gGlobalTexturesC.gGlobalTextureRotENUM.gGlobalTextureRotH, 2, 1.8, mFile, mRenderType, mWidth, mHeight)
            Assert.Equal(mFolder & "/brick_square.png", mFile)
            ' Rot V picks the Rot=UNI texture, and the width comes back as its propx of 4.
            mTextures.DecideTexture("Brick", gGlobalTexturesC.gGlobalTextureTypeNUM.gGlobalTextureTypSchema, gGlobalTexturesC.gGlobalTextureRotENUM.gGlobalTextureRotV, 2, 1.8, mFile, mRenderType, mWidth, mHeight)
            Assert.Equal(mFolder & "/brick_wide.png", mFile)
            Assert.Equal(4, mWidth)
            ' The 3D_FRONT section has render type 6, so the colour value comes back in the file
            ' argument.
            mTextures.DecideTexture("brick", gGlobalTexturesC.gGlobalTextureTypeNUM.gGlobalTextureTyp3D_front, gGlobalTexturesC.gGlobalTextureRotENUM.gGlobalTextureRotV, 1, 1, mFile, mRenderType, mWidth, mHeight)
            Assert.Equal(gGlobalTexturesC.gGlobalTextureRenderTypeENUM.gGlobalTextureRenderTypFillWithColor, mRenderType)
            Assert.Equal("255", mFile)
            ' The argument is cleared first so the leftover "255" cannot pass the check; with no
            ' 3D_TOP section it stays empty.
            mFile = ""
            mTextures.DecideTexture("brick", gGlobalTexturesC.gGlobalTextureTypeNUM.gGlobalTextureTyp3D_Top, gGlobalTexturesC.gGlobalTextureRotENUM.gGlobalTextureRotV, 1, 1, mFile, mRenderType, mWidth, mHeight)
            Assert.Equal("", mFile)
            ' A name with no .tex file falls back to the folder's legacy subfolder, joined with a
            ' backslash.
            mTextures.DecideTexture("Wood", gGlobalTexturesC.gGlobalTextureTypeNUM.gGlobalTextureTypSchema, gGlobalTexturesC.gGlobalTextureRotENUM.gGlobalTextureRotH, 1, 1, mFile, mRenderType, mWidth, mHeight)
            Assert.Equal(mFolder & "\legacy\Wood", mFile)
        Finally
            Directory.Delete(mFolder, True)
        End Try
    End Sub

End Class
