Imports System.Globalization
Imports TORRODOR.ECTClasslib

''' <summary>
''' The editor for a new part: a name, then either its layers (material, thickness in m, thermal
''' conductivity λ in W/mK), from which the U-value follows, or for a window or door its size and
''' U- and g-value.
''' </summary>
Friend Class NewBuildingpartDlg
    Inherits Form

    ''' <summary>
    ''' The requested part type; it sets the construction type and, for openings, chooses between
    ''' door and window.
    ''' </summary>
    Private ReadOnly _type As ECTBuildingpartsGUI.BuildingpartType
    ''' <summary>
    ''' True for windows and doors; it selects the four number fields or the layer grid, and the
    ''' dialog height.
    ''' </summary>
    Private ReadOnly _isOpening As Boolean

    ''' <summary>
    ''' Only tbName exists in every case: tbWidth, tbHeight, tbU and tbG are created for openings,
    ''' dgvLayers otherwise, and the others stay Nothing.
    ''' </summary>
    Private tbName As TextBox
    Private dgvLayers As DataGridView
    Private tbWidth As TextBox
    Private tbHeight As TextBox
    Private tbU As TextBox
    Private tbG As TextBox
    ''' <summary>
    ''' Handled by btOK_Click so the input is checked first; unlike Cancel it carries no
    ''' DialogResult, so a failed check leaves the dialog open.
    ''' </summary>
    Private WithEvents btOK As Button
    Private btCancel As Button

    ''' <summary>
    ''' The part made on OK.
    ''' </summary>
    Friend Property Buildingpart As TORRODOR.ECTClasslib.ECTClasslib

    Friend Sub New(ByVal pType As ECTBuildingpartsGUI.BuildingpartType)
        _type = pType
        _isOpening = (pType = ECTBuildingpartsGUI.BuildingpartType.BT_WINDOW OrElse pType = ECTBuildingpartsGUI.BuildingpartType.BT_DOOR)

        Name = "NewBuildingpartDlg"
        Text = "New building part"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ' The buttons below sit 36 px above the bottom of this height, which is 200 px for
        ' openings and 300 px for the grid.
        ClientSize = New Size(440, If(_isOpening, 200, 300))

        tbName = AddField("tbName", "Name", 12)
        If _isOpening Then
            tbWidth = AddField("tbWidth", "Width [m]", 42)
            tbHeight = AddField("tbHeight", "Height [m]", 72)
            tbU = AddField("tbU", "U-value [W/m²K]", 102)
            tbG = AddField("tbG", "g-value [0..1]", 132)
        Else
            dgvLayers = New DataGridView()
            dgvLayers.Name = "dgvLayers"
            dgvLayers.Location = New Point(12, 42)
            dgvLayers.Size = New Size(416, 210)
            dgvLayers.Columns.Add("colMaterial", "Material")
            dgvLayers.Columns.Add("colThickness", "Thickness [m]")
            dgvLayers.Columns.Add("colLambda", "λ [W/mK]")
            dgvLayers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Controls.Add(dgvLayers)
        End If

        btOK = New Button()
        btOK.Name = "btOK"
        btOK.Text = "OK"
        btOK.Location = New Point(272, ClientSize.Height - 36)
        Controls.Add(btOK)
        btCancel = New Button()
        btCancel.Name = "btCancel"
        btCancel.Text = "Cancel"
        ' Cancel closes the dialog by itself and leaves Buildingpart Nothing.
        btCancel.DialogResult = DialogResult.Cancel
        btCancel.Location = New Point(353, ClientSize.Height - 36)
        Controls.Add(btCancel)
        AcceptButton = btOK
        CancelButton = btCancel
    End Sub

    Private Function AddField(ByVal pName As String, ByVal pLabel As String, ByVal pTop As Integer) As TextBox
        Dim lLabel As New Label()
        lLabel.Text = pLabel
        lLabel.Location = New Point(12, pTop + 3)
        lLabel.AutoSize = True
        Controls.Add(lLabel)
        Dim lBox As New TextBox()
        lBox.Name = pName
        lBox.Location = New Point(140, pTop)
        lBox.Width = 288
        Controls.Add(lBox)
        Return lBox
    End Function

    ''' <summary>
    ''' Reads a number written with a decimal point or comma.
    ''' </summary>
    Private Shared Function ParseNumber(ByVal pValue As Object, ByRef pResult As Single) As Boolean
        ' Commas become points and the invariant culture parses the rest, so "0,24" and "0.24"
        ' both read as 0.24; Float also allows surrounding blanks and an exponent such as 2.4e-1.
        ' Nothing or blank text fails.
        Return pValue IsNot Nothing AndAlso
            Single.TryParse(pValue.ToString().Trim().Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, pResult)
    End Function

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Dim lError As String = Nothing
        If tbName.Text.Trim() = "" Then
            lError = "Please enter a name."
        ElseIf _isOpening Then
            Buildingpart = MakeWindowDoor(lError)
        Else
            Buildingpart = MakeConstruction(lError)
        End If
        ' On any error the partial result is dropped and DialogResult stays unset, so the user can
        ' correct the input.
        If lError IsNot Nothing Then
            Buildingpart = Nothing
            MessageBox.Show(Me, lError, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub

    Private Function MakeWindowDoor(ByRef pError As String) As TORRODOR.ECTClasslib.ECTClasslib
        Dim lWidth, lHeight, lU, lG As Single
        ' All four fields must parse; width, height and U must be above 0 and g must lie within
        ' 0..1, so e.g. g = 1.2 or a width of 0 is rejected.
        If Not (ParseNumber(tbWidth.Text, lWidth) AndAlso ParseNumber(tbHeight.Text, lHeight) AndAlso ParseNumber(tbU.Text, lU) AndAlso ParseNumber(tbG.Text, lG)) _
           OrElse lWidth <= 0 OrElse lHeight <= 0 OrElse lU <= 0 OrElse lG < 0 OrElse lG > 1 Then
            pError = "Please enter width and height (m), a U-value above 0 and a g-value from 0 to 1."
            Return Nothing
        End If

        Dim lWd As New ECTWindowDoor()
        lWd.Name = tbName.Text.Trim()
        ' Doors become external doors and windows external windows; internal types are never made
        ' here.
        lWd.WindowDoorType = If(_type = ECTBuildingpartsGUI.BuildingpartType.BT_DOOR, ENUMWindowDoorType.EXTERNALDOOR, ENUMWindowDoorType.EXTERNALWINDOW)
        lWd.Addons.Body.Width = lWidth
        lWd.Addons.Body.Height = lHeight
        lWd.Addons.Physics.u = lU
        lWd.Addons.Physics.g = lG

        Dim lPart As New TORRODOR.ECTClasslib.ECTClasslib()
        ' ECTMaterials is set to an empty array, so an OK result never has it Nothing, unlike the
        ' library NewBuildingpart hands back on Cancel.
        lPart.ECTMaterials = New ECTMaterial() {}
        lPart.AddECTWindowDoor(lWd)
        Return lPart
    End Function

    ''' <summary>
    ''' One material per layer; U = 1 / (Rsi + Σ thickness/λ + Rse).
    ''' </summary>
    Private Function MakeConstruction(ByRef pError As String) As TORRODOR.ECTClasslib.ECTClasslib
        Dim lCon As New ECTConstruction()
        lCon.Name = tbName.Text.Trim()
        lCon.CounstructionType = ECTBuildingpartsGUI.GetConstructionType(_type)
        lCon.Addons.InputType = ENUMConstructionInputType.SCHICHTAUFBAU

        Dim lPart As New TORRODOR.ECTClasslib.ECTClasslib()
        Dim lResistance As Single = 0
        Dim lThickness As Single = 0
        ' Rows are read in grid order, so the first row becomes the first layer; the trailing
        ' new-row placeholder is skipped, and one bad row rejects the whole part.
        For Each lRow As DataGridViewRow In dgvLayers.Rows
            If lRow.IsNewRow Then Continue For
            ' An empty cell's Value is Nothing; If() turns it into "" so the check below rejects
            ' it.
            Dim lMaterialName As String = If(lRow.Cells(0).Value, "").ToString().Trim()
            Dim lLayerThickness, lLambda As Single
            If lMaterialName = "" OrElse Not ParseNumber(lRow.Cells(1).Value, lLayerThickness) OrElse Not ParseNumber(lRow.Cells(2).Value, lLambda) _
               OrElse lLayerThickness <= 0 OrElse lLambda <= 0 Then
                pError = "Each layer needs a material, a thickness (m) and a λ (W/mK) above 0."
                Return Nothing
            End If

            ' Every row gets its own new material, even when two rows name the same one; the layer
            ' refers to it by UniqueID, which BtCatalogueInfoCntrl resolves to show the name and
            ' λ.
            Dim lMaterial As New ECTMaterial()
            lMaterial.Name = lMaterialName
            lMaterial.Addons.Physics.lambda = lLambda
            lPart.AddECTMaterial(lMaterial)

            Dim lLayer As New ECTConstructionAddonsLayer()
            lLayer.Name = lMaterialName
            lLayer.LayerType = ENUMLayerType.homogeneous
            lLayer.Thickness = lLayerThickness
            lLayer.Materials = New ECTConstructionAddonsLayersMaterial() {New ECTConstructionAddonsLayersMaterial() With {.MaterialUniqueID = lMaterial.UniqueID}}
            lCon.Addons.AddLayer(lLayer)

            ' Adds thickness/λ, e.g. a 0.24 m layer with λ 0.79 adds about 0.304 m²K/W.
            lResistance += lLayerThickness / lLambda
            lThickness += lLayerThickness
        Next
        ' An empty grid is caught only here, after the loop, by Layers still being Nothing.
        If lCon.Addons.Layers Is Nothing Then
            pError = "Please enter at least one layer."
            Return Nothing
        End If

        Dim lRsi, lRse As Single
        ECTBuildingpartsGUI.GetSurfaceResistances(lCon.CounstructionType, lRsi, lRse)
        With lCon.Addons.Physics
            .RS_i = lRsi
            .RS_e = lRse
            .thickness = lThickness
            ' For an external wall (Rsi 0.13, Rse 0.04) with that single layer, U = 1 / (0.13 +
            ' 0.304 + 0.04) ≈ 2.11 W/m²K; the sum is above 0 because each layer passed the checks
            ' above.
            .u = 1 / (lRsi + lResistance + lRse)
        End With
        lPart.AddECTConstruction(lCon)
        Return lPart
    End Function

End Class
