Imports System.Xml.Linq
Imports TORRODOR.ECTClasslib
Imports Xunit

Public Class ConvertTests

    ''' <summary>
    ''' Builds a layer of the given thickness and registers it on the construction's Addons. It
    ''' attaches the material only by its UniqueID, and skips that step when the material is
    ''' Nothing. It returns the layer so a caller can add more materials or settings to it.
    ''' </summary>
    Private Shared Function AddLayer(ByVal pConstruction As ECTConstruction, ByVal pThickness As Single, ByVal pMaterial As ECTMaterial) As ECTConstructionAddonsLayer
        Dim mLayer As New ECTConstructionAddonsLayer() With {.Thickness = pThickness}
        If pMaterial IsNot Nothing Then
            mLayer.AddMaterial(New ECTConstructionAddonsLayersMaterial() With {.MaterialUniqueID = pMaterial.UniqueID})
        End If
        pConstruction.Addons.AddLayer(mLayer)
        Return mLayer
    End Function

    <Fact>
    Public Sub ConstructionWithTwoLayersBecomesOneCompositeWithSummedThickness()
        Dim mLib As New ECTClasslib()
        Dim mBrick As New ECTMaterial() With {.Name = "Brick"}
        Dim mPlaster As New ECTMaterial() With {.Name = "Plaster"}
        mLib.AddECTMaterial(mBrick)
        mLib.AddECTMaterial(mPlaster)
        Dim mWall As New ECTConstruction() With {.Name = "Outer wall"}
        AddLayer(mWall, 0.25F, mBrick)
        AddLayer(mWall, 0.02F, mPlaster)
        mLib.AddECTConstruction(mWall)

        ' The whole library is converted, and each material ID is resolved against the materials
        ' added above.
        Dim mXml As String = ECTClassLibToARCHline.ConvertECTConstruction2ARCHlineSet(mLib)
        Dim mComposite As XElement = XElement.Parse(mXml).Element("composite")

        Assert.Equal("Outer wall", mComposite.Attribute("name").Value)
        ' This is checked on the raw string, not the parsed element, because an XML parser
        ' normalizes a lone CR in text to LF.
        Assert.Contains("<description>Brick" & vbCr & "Plaster</description>", mXml)
        Dim mDefinition As XElement = mComposite.Element("definition")
        ' Single-precision 0.25 + 0.02 need not be exactly 0.27, so only five decimal places are
        ' compared.
        Assert.Equal(0.27F, CSng(mDefinition.Element("defaults").Element("globalthickness").Attribute("value").Value), 5)
        Assert.Equal({mBrick.UniqueID, mPlaster.UniqueID}, mDefinition.Element("components").Elements("component").Select(Function(c) c.Attribute("id").Value))
        ' The order of rszitem entries is not asserted, so the names are sorted before comparing.
        Assert.Equal({"Brick", "Plaster"}, mComposite.Element("rszdb").Elements("rszitem").Select(Function(i) i.Attribute("name").Value).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub ThicknessesUseAPointOnACommaLocale()
        Dim mLib As New ECTClasslib()
        Dim mBrick As New ECTMaterial() With {.Name = "Brick"}
        mLib.AddECTMaterial(mBrick)
        Dim mWall As New ECTConstruction() With {.Name = "Wall"}
        AddLayer(mWall, 0.25F, mBrick)
        mLib.AddECTConstruction(mWall)
        ' The caller's culture is saved and restored in Finally so later tests on this thread keep
        ' their own decimal separator.
        Dim mCulture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        Dim mXml As String
        Try
            ' German formatting uses a comma as the decimal separator, but the output must still
            ' read 0.25 with a point.
            Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
            mXml = ECTClassLibToARCHline.ConvertECTConstruction2ARCHlineSet(mLib)
        Finally
            Globalization.CultureInfo.CurrentCulture = mCulture
        End Try
        ' These asserts match exact attribute text, which proves the point is in the written XML
        ' and not only in a parsed value.
        Assert.Contains("<globalthickness value=""0.25"" />", mXml)
        Assert.Contains("<component thickness=""0.25""", mXml)
    End Sub

    <Fact>
    Public Sub InhomogeneousLayerUsesItsLargestShareAndEmptyLayerIsRefused()
        Dim mLib As New ECTClasslib()
        Dim mWood As New ECTMaterial() With {.Name = "Wood"}
        Dim mWool As New ECTMaterial() With {.Name = "Wool"}
        mLib.AddECTMaterial(mWood)
        mLib.AddECTMaterial(mWool)
        Dim mRoof As New ECTConstruction() With {.Name = "Roof"}
        Dim mLayer As ECTConstructionAddonsLayer = AddLayer(mRoof, 0.2F, mWood)
        ' The layer now lists two materials; the inhomogeneous settings give them shares of 0.15
        ' and 0.85.
        mLayer.AddMaterial(New ECTConstructionAddonsLayersMaterial() With {.MaterialUniqueID = mWool.UniqueID})
        mLayer.InhomogeneousSettings = New ECTConstructionAddonsLayersInhomogeneousSettings() With {.Material = {
            New ECTConstructionAddonsLayersInhomogeneousSettingsMaterials() With {.MaterialUniqueID = mWood.UniqueID, .EffectiveProcentual = 0.15F},
            New ECTConstructionAddonsLayersInhomogeneousSettingsMaterials() With {.MaterialUniqueID = mWool.UniqueID, .EffectiveProcentual = 0.85F}}}
        mLib.AddECTConstruction(mRoof)

        ' This overload takes the library, for material lookup, plus the one construction to
        ' convert.
        Dim mComposite As XElement = XElement.Parse(ECTClassLibToARCHline.ConvertECTConstruction2ARCHlineSet(mLib, mRoof)).Element("composite")
        ' Each share is written as name(percent%) with no separator: 0.15 becomes Wood(15%).
        Assert.Equal("Wood(15%)Wool(85%)", mComposite.Element("description").Value)
        ' Only one component is written, and it is Wool, the material with the larger share (0.85
        ' against 0.15).
        Assert.Equal(mWool.UniqueID, mComposite.Element("definition").Element("components").Element("component").Attribute("id").Value)

        Dim mEmpty As New ECTConstruction() With {.Name = "Empty"}
        ' The Materials array is explicitly set to an empty array, so the layer holds no material
        ' at all. The construction is not added to the library, and conversion must still fail on
        ' it.
        AddLayer(mEmpty, 0.1F, Nothing).Materials = {}
        ' Throws(Of Exception) passes only for exactly System.Exception, not for a derived type.
        ' Source and Message identify the converter and the construction by name.
        Dim mError As Exception = Assert.Throws(Of Exception)(Function() ECTClassLibToARCHline.ConvertECTConstruction2ARCHlineSet(mLib, mEmpty))
        Assert.Equal("ECTClassLibToARCHline", mError.Source)
        Assert.Contains("Empty", mError.Message)
    End Sub

End Class
