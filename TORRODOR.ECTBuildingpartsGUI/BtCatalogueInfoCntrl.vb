Imports TORRODOR.ECTClasslib

''' <summary>
''' Shows the details of the selected part: name, type, layers or size, U-value. Nothing clears it.
''' </summary>
Public Class BtCatalogueInfoCntrl
    Inherits UserControl

    ''' <summary>
    ''' Read-only and multiline; InfoContainer replaces its whole text on each set.
    ''' </summary>
    Private tbInfo As TextBox
    Private _infoContainer As TORRODOR.ECTClasslib.ECTClasslib

    Public Sub New()
        tbInfo = New TextBox()
        tbInfo.Name = "tbInfo"
        tbInfo.Dock = DockStyle.Fill
        tbInfo.Multiline = True
        tbInfo.ReadOnly = True
        tbInfo.ScrollBars = ScrollBars.Vertical
        Controls.Add(tbInfo)
    End Sub

    Public Property InfoContainer As TORRODOR.ECTClasslib.ECTClasslib
        Get
            Return _infoContainer
        End Get
        Set(ByVal value As TORRODOR.ECTClasslib.ECTClasslib)
            _infoContainer = value
            ' Every set rebuilds the whole text from the part, so later changes to the same part
            ' show only after it is set again.
            tbInfo.Lines = InfoLines(value).ToArray()
        End Set
    End Property

    ''' <summary>
    ''' Uses only the first construction or, if there is none, the first window or door; further
    ''' items are not shown, and a part holding neither gives no lines.
    ''' </summary>
    Private Shared Function InfoLines(ByVal pPart As TORRODOR.ECTClasslib.ECTClasslib) As List(Of String)
        Dim lLines As New List(Of String)
        If pPart Is Nothing Then Return lLines

        If pPart.ECTConstructions IsNot Nothing AndAlso pPart.ECTConstructions.Length > 0 Then
            Dim lCon As ECTConstruction = pPart.ECTConstructions(0)
            lLines.Add("Name: " & lCon.Name)
            lLines.Add("Type: " & lCon.CounstructionType.ToString())
            ' Layers are listed only when present; the U-value line follows either way.
            If lCon.Addons.Layers IsNot Nothing Then
                lLines.Add("Layers:")
                For Each lLayer As ECTConstructionAddonsLayer In lCon.Addons.Layers
                    ' Each line is the thickness to three decimals in the current culture, then
                    ' the material names, e.g. "  0.240 m  Brick (λ 0.790)" with a point as
                    ' decimal separator.
                    lLines.Add("  " & lLayer.Thickness.ToString("0.000") & " m  " & MaterialNames(pPart, lLayer))
                Next
            End If
            lLines.Add("U-value: " & lCon.Addons.Physics.u.ToString("0.00") & " W/m²K")
        ElseIf pPart.ECTWindowDoors IsNot Nothing AndAlso pPart.ECTWindowDoors.Length > 0 Then
            Dim lWd As ECTWindowDoor = pPart.ECTWindowDoors(0)
            lLines.Add("Name: " & lWd.Name)
            lLines.Add("Type: " & lWd.WindowDoorType.ToString())
            lLines.Add("Size: " & lWd.Addons.Body.Width.ToString("0.00") & " x " & lWd.Addons.Body.Height.ToString("0.00") & " m")
            lLines.Add("U-value: " & lWd.Addons.Physics.u.ToString("0.00") & " W/m²K")
            lLines.Add("g-value: " & lWd.Addons.Physics.g.ToString("0.00"))
        End If
        Return lLines
    End Function

    Private Shared Function MaterialNames(ByVal pPart As TORRODOR.ECTClasslib.ECTClasslib, ByVal pLayer As ECTConstructionAddonsLayer) As String
        ' Falls back to the layer's own name when either list is missing.
        If pLayer.Materials Is Nothing OrElse pPart.ECTMaterials Is Nothing Then Return pLayer.Name
        ' Pairs each layer material with every part material of equal UniqueID; unmatched IDs are
        ' left out, so no match at all gives an empty string, and a duplicate ID in ECTMaterials
        ' lists that material twice.
        Return String.Join(", ", From lLayerMat In pLayer.Materials
                                 From lMat In pPart.ECTMaterials
                                 Where lMat.UniqueID = lLayerMat.MaterialUniqueID
                                 Select lMat.Name & " (λ " & lMat.Addons.Physics.lambda.ToString("0.000") & ")")
    End Function

End Class
