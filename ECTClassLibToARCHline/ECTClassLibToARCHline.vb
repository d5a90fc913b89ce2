' Turns one construction from an ECT class library into an arch|line composite XML document and
' returns it as a string. The two-argument overload does the work: it checks its inputs, then
' walks the construction's layers once to build a text description and a summed thickness. A
' second pass over the same layers picks one material per layer, writes a component element for
' each and collects the materials used. Those collected materials are then written to the rszdb
' section, and the writer is closed before the string is read.
Option Explicit On

Public Module ECTClassLibToARCHline

    Public Function ConvertECTConstruction2ARCHlineSet(ByVal ECTClasslib As TORRODOR.ECTClasslib.ECTClasslib) As String
        ' Passing Nothing makes the full overload fall back to the library's first construction.
        Return ConvertECTConstruction2ARCHlineSet(ECTClasslib, Nothing)
    End Function

    Public Function ConvertECTConstruction2ARCHlineSet(ByVal ECTClasslib As TORRODOR.ECTClasslib.ECTClasslib _
                                                      , ByVal ECTConstruction As TORRODOR.ECTClasslib.ECTConstruction) As String
        '
        ' Convert an ECTConstruction to an arch|line construction-set
        '
        If ECTClasslib Is Nothing Then
            Throw New Exception("Parameter ECTClasslib is nothing")
        End If

        If ECTConstruction Is Nothing Then
            'use first ECTConstruction 
            ECTConstruction = ECTClasslib.ECTConstructions(0)
        End If
        If ECTConstruction Is Nothing Then
            Throw New Exception("No ECTConstruction found in ECTClasslib")
        End If
        If ECTConstruction.Addons Is Nothing Then
            Throw New Exception("ECTConstruction.Addons is nothing")
        End If
        If ECTConstruction.Addons.Layers Is Nothing Then
            Throw New Exception("ECTConstruction.Addons.Layers is nothing")
        End If

        Dim lGlobalThickness As Single
        Dim lDescriptionConstructionLayers As String = ""
        For Each lECTConstructionAddonsLayer As TORRODOR.ECTClasslib.ECTConstructionAddonsLayer _
        In ECTConstruction.Addons.Layers

            Dim lDescriptionLayerMaterial As String = ""
            ' Layer text comes from how many materials the layer lists: one gives the material's
            ' name, several give names with shares, and none throws below.
            If lECTConstructionAddonsLayer.Materials.Count = 1 Then
                Dim lECTMaterial As TORRODOR.ECTClasslib.ECTMaterial
                '1 material in layer
                Dim lECTClasslibUtils As New ECTClasslibUtils
                lECTMaterial = lECTClasslibUtils.FindMaterialByUniqueID(ECTClasslib, lECTConstructionAddonsLayer.Materials(0).MaterialUniqueID)
                lDescriptionLayerMaterial = lECTMaterial.Name
            ElseIf lECTConstructionAddonsLayer.Materials.Count > 1 Then
                '
                ' more than 1 material in layer
                lDescriptionLayerMaterial = ""
                ' The shares come from InhomogeneousSettings.Material, not from layer.Materials,
                ' whose count only selects this branch. Names are joined with no separator: shares
                ' 0.6 and 0.4 give Format(60,"#0") and Format(40,"#0"), so
                ' "Brick(60%)Insulation(40%)".
                For Each lInhomogeneousMaterial As TORRODOR.ECTClasslib.ECTConstructionAddonsLayersInhomogeneousSettingsMaterials _
                In lECTConstructionAddonsLayer.InhomogeneousSettings.Material
                    Dim lECTMaterial As TORRODOR.ECTClasslib.ECTMaterial
                    Dim lECTClasslibUtils As New ECTClasslibUtils
                    lECTMaterial = lECTClasslibUtils.FindMaterialByUniqueID(ECTClasslib, lInhomogeneousMaterial.MaterialUniqueID)
                    lDescriptionLayerMaterial = lDescriptionLayerMaterial _
                                                & lECTMaterial.Name & "(" _
                                                & Format(lInhomogeneousMaterial.EffectiveProcentual * 100, "#0") & "%)"
                Next
            Else
                Throw New Exception("The Construction:" & ECTConstruction.Name & " has an invalid inhomogenous layer setting (layer.Materials.count=" _
                                    & lECTConstructionAddonsLayer.Materials.Count & ").")
            End If
            ' The IIf puts vbCr only between layers, so two layers give "Plaster" & vbCr &
            ' "Brick(60%)Insulation(40%)" with no leading separator.
            lDescriptionConstructionLayers = lDescriptionConstructionLayers _
            & IIf(lDescriptionConstructionLayers = "", "", vbCr) _
            & lDescriptionLayerMaterial
            ' Thickness is summed as a Single, so layers of 0.015 and 0.24 give about 0.255, with
            ' ordinary float rounding.
            lGlobalThickness += lECTConstructionAddonsLayer.Thickness
        Next

        'create xml output
        '
        Dim lStringWriter As New System.IO.StringWriter
        ' The XML goes into the StringWriter's buffer, indented four spaces per level, and is only
        ' read out after the writer is closed at the end.
        Dim lxmlTextWriter As New System.Xml.XmlTextWriter(lStringWriter)
        With lxmlTextWriter
            .Formatting = Xml.Formatting.Indented
            .Indentation = 4
            '
            .WriteStartElement("composites")
            '
            .WriteStartElement("versioninfo")
            .WriteAttributeString("ac", "XXX")
            .WriteAttributeString("ad", "XXX")
            .WriteAttributeString("data", "XXX")
            .WriteAttributeString("libver", "XXX")
            .WriteAttributeString("liburl", "XXX")
            .WriteEndElement() 'versioninfo
            '
            .WriteStartElement("composite")
            .WriteAttributeString("name", ECTConstruction.Name)
            .WriteElementString("description", lDescriptionConstructionLayers)
            '
            .WriteStartElement("definition")
            .WriteAttributeString("unit", "m")
            '
            .WriteStartElement("defaults")
            '
            .WriteStartElement("globalthickness")
            ' The invariant culture makes the decimal separator a point whatever the machine's
            ' locale is.
            .WriteAttributeString("value", lGlobalThickness.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement() 'globalthickness
            '
            .WriteStartElement("globalheight")
            .WriteAttributeString("value", "XXX")
            .WriteEndElement() 'globalheight
            '
            .WriteStartElement("usable")
            .WriteAttributeString("value", "XXX")
            .WriteEndElement() 'usable
            '
            .WriteStartElement("type")
            .WriteAttributeString("value", "XXX")
            .WriteEndElement() 'type
            '
            .WriteStartElement("OutSideAlfa")
            .WriteAttributeString("value", "XXX")
            .WriteEndElement() 'OutSideAlfa
            '
            .WriteStartElement("InSideAlfa")
            .WriteAttributeString("value", "XXX")
            .WriteEndElement() 'InSideAlfa
            '
            .WriteEndElement() 'defaults
            '
            .WriteStartElement("components")
            '
            Dim lHashSet As New HashSet(Of TORRODOR.ECTClasslib.ECTMaterial)
            ' This second pass visits the layers in the same order as the first, so the components
            ' appear in layer order.
            For Each lECTConstructionAddonsLayer As TORRODOR.ECTClasslib.ECTConstructionAddonsLayer _
            In ECTConstruction.Addons.Layers
                '
                Dim lECTMaterialUniqueID As String = ""
                If lECTConstructionAddonsLayer.Materials.Count = 1 Then
                    '1 material in layer
                    lECTMaterialUniqueID = lECTConstructionAddonsLayer.Materials(0).MaterialUniqueID
                ElseIf lECTConstructionAddonsLayer.Materials.Count > 1 Then
                    '
                    'get effective default material (highest "procentual", 
                    ' if non is highest the first)
                    'archline has not this function so use "inhomogeneous"
                    Dim lProcentual As Single = -1
                    '
                    For Each lECTConstructionAddonsLayersInhomogeneousSettingsMaterials As TORRODOR.ECTClasslib.ECTConstructionAddonsLayersInhomogeneousSettingsMaterials _
                    In lECTConstructionAddonsLayer.InhomogeneousSettings.Material
                        '
                        If lProcentual < lECTConstructionAddonsLayersInhomogeneousSettingsMaterials.EffectiveProcentual Then
                            lProcentual = lECTConstructionAddonsLayersInhomogeneousSettingsMaterials.EffectiveProcentual
                            lECTMaterialUniqueID = lECTConstructionAddonsLayersInhomogeneousSettingsMaterials.MaterialUniqueID
                        End If
                    Next
                End If
                Dim lECTMaterial As TORRODOR.ECTClasslib.ECTMaterial
                Dim lECTClasslibUtils As New ECTClasslibUtils
                ' The lookup runs before the check below, so an empty ID is passed to
                ' FindMaterialByUniqueID as it stands.
                lECTMaterial = lECTClasslibUtils.FindMaterialByUniqueID(ECTClasslib, lECTMaterialUniqueID)
                ' A layer with no materials reaches here with an empty ID and throws this error.
                ' That case cannot arise in practice, because the first pass has already thrown
                ' for it.
                If lECTMaterialUniqueID = "" Or lECTMaterial Is Nothing Then
                    Throw New Exception("The Construction:" & ECTConstruction.Name & " has a layer which default material cannot be evaluated.")
                End If
                ' The set keeps each material only once by the type's default equality, so a
                ' material shared by several layers gets a single rszitem entry.
                lHashSet.Add(lECTMaterial)
                .WriteStartElement("component")
                ' Written with the invariant culture, so the decimal separator is always a point.
                .WriteAttributeString("thickness", lECTConstructionAddonsLayer.Thickness.ToString(Globalization.CultureInfo.InvariantCulture))
                ' The id is the material's unique ID, the same value the matching rszitem carries,
                ' which links a component to its material entry.
                .WriteAttributeString("id", lECTMaterialUniqueID)
                .WriteAttributeString("core", "XXX")
                .WriteAttributeString("filltype", "XXX")
                .WriteAttributeString("density", "XXX")
                .WriteAttributeString("SteamDiffCond", "XXX")
                .WriteAttributeString("ThermalCond", "XXX")
                .WriteAttributeString("HeatCapacity", "XXX")
                .WriteEndElement()
            Next
            .WriteEndElement()  'components
            .WriteEndElement()  'definition
            '
            .WriteStartElement("rszdb")
            ' Entries follow the set's enumeration order, not layer order.
            For Each lECTMaterial As TORRODOR.ECTClasslib.ECTMaterial In lHashSet
                .WriteStartElement("rszitem")
                .WriteAttributeString("id", lECTMaterial.UniqueID)
                .WriteAttributeString("name", lECTMaterial.Name)
                .WriteAttributeString("unit", "XXX")
                .WriteAttributeString("unitcalc", "XXX")
                .WriteAttributeString("B", "XXX")
                .WriteEndElement() 'item
            Next
            .WriteEndElement() 'rszdb
            '
            .WriteEndElement() 'composite
            .WriteEndElement() 'composites
            '
            .Flush()
            .Close()
        End With
        '
        ConvertECTConstruction2ARCHlineSet = lStringWriter.ToString

    End Function

End Module
