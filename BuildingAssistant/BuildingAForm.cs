/*
 * A dialog for editing a building floor by floor and room by room, backed by a BuildingAssistant
 * built from the geometry data set passed in. Selecting a floor loads its height, name and room
 * count, then loads the first room; selecting a room copies its stored shape, zone, colour,
 * heights and offsets into the controls. Almost every edit handler funnels into
 * WriteSingleRoomValues, which rebuilds the room's Shape from the controls, stores it, redraws the
 * small preview and raises GeoDataChanged and related events through ecoBAEvent. Control values
 * are stored multiplied by 1000, so a control showing 3.5 writes 3500. The flags initializing and
 * roomUpdateActive stop writes while the form is being filled. BuildingAForm_Shown clears them, so
 * real writes begin only after the form is shown.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    public partial class BuildingAForm : KryptonForm
    {
        #region Constructor

        /// <summary>
        /// Stays true from construction until BuildingAForm_Shown, so WriteSingleRoomValues only
        /// refreshes the preview while controls get their first values.
        /// </summary>
        private bool initializing = true;
        private Globals _globals;
        /// <summary>
        /// Owns the geometry data, and every floor and room read or write goes through it. Floor
        /// and room numbers passed to it are the 1-based values of nudActualFloor and
        /// nudActualRoom.
        /// </summary>
        private BuildingAssistant _bAssistant;
        /// <summary>
        /// Shape of the selected room. It is replaced by each load and each write, but the roof
        /// dialog and nudMainRoofAngle_ValueChanged change its roof angles in place.
        /// </summary>
        private Shape _actualShape;
        /// <summary>
        /// Taken from the gallery index or from the loaded shape, and copied into the rebuilt
        /// shape's Kind on each write.
        /// </summary>
        private ShapeKind _actualShapeKind;
        /// <summary>
        /// True while a load copies stored data into the controls. The ValueChanged events those
        /// assignments raise must not write half-loaded values back.
        /// </summary>
        private bool roomUpdateActive;
        /// <summary>
        /// Set only by the gallery handler. While true, a write drops the old roof angles and may
        /// offer to delete openings; the write then clears it.
        /// </summary>
        private bool _shapeChanged = false;
        
        public BuildingAForm(Globals glob, GeometryDB.GeometryDataSet geoData)
        {
            // The designer code wires event handlers, so flags are forced true straight after it
            // to keep the assignments below from writing data.
            InitializeComponent();
            initializing = true;
            _globals = glob;
            roomUpdateActive = true;

            cbZone.Items.Clear();

            // Zone names come from the assistant. The combo list must not be empty, because
            // AddRoom without copy uses Items[0].
            _bAssistant = new BuildingAssistant(_globals, geoData);
            foreach (string zone in _bAssistant.GetZoneNames())
            {
                this.cbZone.Items.Add(zone);
            }
            selectFloorShape.ImageList = _bAssistant.FloorShapes();
            selectFloorShape.SelectedIndex = 0;
            // The handler is called directly so that field visibility and _actualShapeKind follow
            // the first gallery entry.
            selectFloorShape_SelectedIndexChanged(null, null);
            // nudActualFloor keeps its designer value of 1, so this loads floor 1 and then its
            // room 1.
            nudActualFloor.Maximum = _bAssistant.GetFloorCount();
            lNumFloors.Text = "/" + _bAssistant.GetFloorCount().ToString();
            nudActualFloor_ValueChanged(this, new System.EventArgs());
        }

        #endregion // Constructor

        #region Properties

        public GeometryDB.GeometryDataSet GeoData
        {
            get { return _bAssistant.GeoData; }
        }

        #endregion // Properties

        #region Events
        public event EcoDBEventHandler ecoBAEvent;

        private void SendEcoDBEvent(EcoDBEventArgs args)
        {
            // Copying the delegate to a local first means a handler removed between the null check
            // and the call cannot cause a null invocation.
            EcoDBEventHandler ecoEvent = ecoBAEvent;
            if (ecoEvent != null)
                ecoEvent(this, args);
        }

        #endregion // Events

        #region Floorshape-Controls
        /// <summary>
        /// Shows or hides values and labels depending on what shape is choosen.
        /// </summary>
        private void selectFloorShape_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The image key of the selected gallery entry is a six-character flag string in the
            // order L, M, N, B, C, D, where '1' shows that value. For example, "110100" shows L, M
            // and B and hides N, C and D. A key of any other length leaves visibility and
            // _actualShapeKind unchanged.
            string shapeString = selectFloorShape.ImageList.Images.Keys[selectFloorShape.SelectedIndex];
            if (shapeString.Length != 6)
            {
                return;
            }
            numValL.Visible = shapeString[0] == '1';
            numValM.Visible = shapeString[1] == '1';
            numValN.Visible = shapeString[2] == '1';
            numValB.Visible = shapeString[3] == '1';
            numValC.Visible = shapeString[4] == '1';
            numValD.Visible = shapeString[5] == '1';
            lValL.Visible = numValL.Visible;
            lValB.Visible = numValB.Visible;
            lValC.Visible = numValC.Visible;
            lValM.Visible = numValM.Visible;
            lValN.Visible = numValN.Visible;
            lValD.Visible = numValD.Visible;
            lUnitValL.Visible = numValL.Visible;
            lUnitValB.Visible = numValB.Visible;
            lUnitValC.Visible = numValC.Visible;
            lUnitValM.Visible = numValM.Visible;
            lUnitValN.Visible = numValN.Visible;
            lUnitValD.Visible = numValD.Visible;

            // The gallery index is cast straight to ShapeKind, so the image order in FloorShapes()
            // must match the enum order.
            _actualShapeKind = (ShapeKind)this.selectFloorShape.SelectedIndex;

            switch (_actualShapeKind)
            {
                case ShapeKind.Rectangle:
                    break;
                case ShapeKind.LForm:
                    break;
                case ShapeKind.TForm:
                    break;
                case ShapeKind.UForm:
                    // Makes C larger than D. For example, C = 3.5 and D = 3.5 becomes C = 5.5.
                    // Each assignment raises the control's ValueChanged and so another write.
                    if (numValC.Value <= numValD.Value)
                        numValC.Value = numValD.Value + 2;
                    break;
                case ShapeKind.OForm:
                    // If C + D reaches two thirds of B, both are set to B / 3. For example, B =
                    // 6.5 and C = D = 3.5 gives 7 >= 4.33, so C and D become about 2.17.
                    if ((numValC.Value + numValD.Value) >= 2 * numValB.Value / 3)
                        numValD.Value = numValC.Value = numValB.Value / 3;
                    break;
                default:
                    break;

            }
            _shapeChanged = true;
            WriteSingleRoomValues();
        }

        private void selectFloorShape_Click(object sender, EventArgs e)
        {
        }

        #endregion // Floorshape-Controls

        #region Controls

        private void tbRoomName_TextChanged(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        /// <summary>
        /// Wired to numValL. Likewise numValD_ValueChanged serves numValM, numValE_ValueChanged
        /// serves numValN and numValD_ValueChanged_1 serves numValD, so every shape value triggers
        /// a full room write.
        /// </summary>
        private void numValA_ValueChanged(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        private void numValB_ValueChanged(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        private void numValC_ValueChanged(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        private void numValD_ValueChanged(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        private void numValE_ValueChanged(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        #endregion // Controls

        #region Floors

        private void numValD_ValueChanged_1(object sender, EventArgs e)
        {
            WriteSingleRoomValues();
        }

        private void numValFloorHeight_ValueChanged(object sender, EventArgs e)
        {
            // Skipped during a load, otherwise filling the control would write the same height
            // straight back.
            if (roomUpdateActive) { return; }
            _bAssistant.UpdateFloor(Convert.ToInt32(nudActualFloor.Value), 1000 * Convert.ToDouble(numValFloorHeight.Value));
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.GeoDataChanged));
        }

        private void nudActualFloor_ValueChanged(object sender, EventArgs e)
        {
            // The flag stays up across the room load, and nudActualRoom_ValueChanged lowers it
            // itself, so it is set false again at the end.
            roomUpdateActive = true;

            numValFloorHeight.Value = Convert.ToDecimal(_bAssistant.GetFloorHeight(Convert.ToInt32(nudActualFloor.Value)) / 1000);
            tbFloorName.Text = _bAssistant.GetFloorName(Convert.ToInt32(nudActualFloor.Value));
            lNumRooms.Text = "/" + _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value)).ToString();
            // Maximum is set before Value, so the room spinner always holds a valid room of the
            // new floor.
            nudActualRoom.Maximum = _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value));
            nudActualRoom.Value = 1;
            // Called directly because setting Value to 1 raises no event when the value already
            // was 1.
            nudActualRoom_ValueChanged(sender, e);
            btFloorDelete.Enabled = (_bAssistant.GetFloorCount() > 1);

            roomUpdateActive = false;
        }

        private void btEditFloor_Click(object sender, EventArgs e)
        {
            // Only changes the kind that the next WriteSingleRoomValues stores.
            _actualShapeKind = ShapeKind.FreeForm;
        }

        private void WriteSingleFloorValues(decimal floorIndex)
        {
            int floor = Convert.ToInt32(floorIndex);
        }

        private void ReadSingleFloorValues(decimal floorIndex)
        {
            int floor = Convert.ToInt32(floorIndex);
        }

        private void AddFloor(bool copy, bool geometryOnly)
        {
            // The new floor gets the height shown for the selected floor and becomes the last
            // floor, numbered GetFloorCount().
            _bAssistant.AddFloor((double)numValFloorHeight.Value * 1000);
            nudActualFloor.Maximum = _bAssistant.GetFloorCount();
            lNumFloors.Text = "/" + _bAssistant.GetFloorCount().ToString();
            if (copy)
            {
                // The loop bound is read from the still-selected source floor. Setting
                // nudActualRoom.Value loads each source room into _actualShape and the controls
                // before AddRoom clones it onto the new floor. Because the target floor differs,
                // no X shift is applied.
                for (int index = 1; index <= _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value)); index++)
                {
                    nudActualRoom.Value = index;
                    AddRoom(copy, geometryOnly, _bAssistant.GetFloorCount());
                    // Each copied room is renamed "<room> floor/index". For example, room 2 copied
                    // onto new floor 3 becomes "… 3/2".
                    _bAssistant.SetRoomName(index, _bAssistant.GetFloorCount(), NorriRio.Properties.Resources.Str_Room + " " + _bAssistant.GetFloorCount().ToString() + "/" + index.ToString());
                }
            }
            else
            {
                AddRoom(copy, geometryOnly, _bAssistant.GetFloorCount());
                _bAssistant.SetRoomName(1, _bAssistant.GetFloorCount(), NorriRio.Properties.Resources.Str_Room + " " + _bAssistant.GetFloorCount().ToString() + "/1");
            }

            // Moves the selection one floor up, and the ValueChanged event loads that floor. This
            // reaches the new floor when the source floor was the last one.
            nudActualFloor.Value++;
        }

        private void cmdCopyFloorGeometryOnly_Execute(object sender, EventArgs e)
        {
            this.AddFloor(true, true);
        }

        private void cmdAddFloor_Execute(object sender, EventArgs e)
        {
            // When copy is false, AddRoom ignores geometryOnly.
            this.AddFloor(false, true);
        }

        private void cmdCopyFloor_Execute(object sender, EventArgs e)
        {
            this.AddFloor(true, false);
        }

        #endregion // Floors

        #region Rooms

        private void WriteSingleRoomValues()
        {
            // Raised before the early return, so a suppressed write still announces it.
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.DrawingMustBeStored));

            // While loading or initializing, the controls are not written back and only the
            // preview is redrawn.
            if ((roomUpdateActive) || (initializing))
            {
                pbPreviewSmall.Image = _bAssistant.GetPreviewBitmap(
                    Convert.ToInt32(nudActualRoom.Value),
                    Convert.ToInt32(nudActualFloor.Value),
                    pbPreviewSmall.Width,
                    pbPreviewSmall.Height);
                return;
            }

            this.Cursor = Cursors.WaitCursor;

            // The roof angles are kept before the shape is replaced. They are restored afterwards
            // unless the shape kind was just changed in the gallery.
            var roofAngles = _actualShape.RoofAngles;
            // create new shape
            this._actualShape = new Shape(ShapeKind.Rectangle);
            _actualShape.Length1 = Convert.ToDouble(numValL.Value * 1000);
            _actualShape.Length2 = Convert.ToDouble(numValM.Value * 1000);
            _actualShape.Length3 = Convert.ToDouble(numValN.Value * 1000);
            _actualShape.Height1 = Convert.ToDouble(numValB.Value * 1000);
            _actualShape.Height2 = Convert.ToDouble(numValC.Value * 1000);
            _actualShape.Height3 = Convert.ToDouble(numValD.Value * 1000);
            this._actualShape.MirrorHorizontal = this.cbMirrorHorizontal.Checked;
            this._actualShape.MirrorVertical = this.cbMirrorVertical.Checked;
            this._actualShape.Rotate = Convert.ToDouble(nudRotateRoom.Value);

            this._actualShape.OffsetX = Convert.ToDouble(this.nudOffsetX.Value * 1000);
            this._actualShape.OffsetY = Convert.ToDouble(this.nudOffsetY.Value * 1000);
            this._actualShape.OffsetComplete = Convert.ToDouble(this.nudOffsetComplete.Value * 1000);
            this._actualShape.HasRoof = this.cbZoneHasRoof.Checked;
            if (!_shapeChanged)
                this._actualShape.RoofAngles = roofAngles;
            this._actualShape.Kind = this._actualShapeKind;
            this._actualShape.CreatePolygon();

            nudZoneHeight.Enabled = cbZoneOwnZoneHeight.Checked;

            // The third argument tells the room to take its height from the floor when the
            // own-height box is unchecked.
            _bAssistant.SetRoomHeight(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value), !cbZoneOwnZoneHeight.Checked, Convert.ToDouble(nudZoneHeight.Value) * 1000);
            _bAssistant.SetRoomBaseHeight(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value), Convert.ToDouble(this.nudOffsetZ.Value) * 1000);
            // The effective height goes to UpdateRoom. For example, unchecked with a floor height
            // of 3 passes 3000, and checked with a zone height of 2.5 passes 2500.
            decimal roomHeight = cbZoneOwnZoneHeight.Checked ? nudZoneHeight.Value : numValFloorHeight.Value;

            _bAssistant.UpdateRoom(
                Convert.ToInt32(nudActualRoom.Value),
                Convert.ToInt32(nudActualFloor.Value),
                this._actualShape,
                tbRoomName.Text,
                this.cbZone.Text,
                this.btColor.BackColor,
                Convert.ToDouble(this.nudOffsetZ.Value * 1000),
                Convert.ToDouble(roomHeight * 1000));
            // The prompt appears only after a gallery shape change on a room that has openings.
            // Short-circuit evaluation keeps the message box from showing otherwise. Answering No
            // keeps the openings.
            if (_shapeChanged && _bAssistant.HasOpenings(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value)) &&
                KryptonMessageBox.Show(NorriRio.Properties.Resources.Str_DeleteOpenings, NorriRio.Properties.Resources.Title_Hint, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                _bAssistant.DeleteOpenings(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            }

            pbPreviewSmall.Image = _bAssistant.GetPreviewBitmap(
                Convert.ToInt32(nudActualRoom.Value),
                Convert.ToInt32(nudActualFloor.Value),
                pbPreviewSmall.Width,
                pbPreviewSmall.Height);

            _shapeChanged = false;

            this.Cursor = Cursors.Default;
            // The overlap warning label is refreshed after every stored change.
            this.lRoomsOverlap.Visible = _bAssistant.OverlappingRoomsOnFloor(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));

            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.RoomLinksModified));
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.GeoDataChanged));
            _globals.UpdateAutoSaveCounter();
        }

        private void nudActualRoom_ValueChanged(object sender, EventArgs e)
        {
            // Every assignment below raises a ValueChanged or TextChanged event. With the flag up
            // those handlers only redraw the preview. Each stored value must fit its control's
            // Minimum and Maximum, for example ±10000 for the offsets, or NumericUpDown rejects
            // it.
            roomUpdateActive = true;
            // copy values of room into controls
            tbRoomName.Text = _bAssistant.GetRoomName(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            // The zone is set before the colour. If cbZone_SelectedIndexChanged replaces the
            // colour with the zone's default red or blue, the stored colour read two lines later
            // still wins.
            this.cbZone.Text = _bAssistant.GetRoomZoneName(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            this._actualShape = _bAssistant.GetRoomShape(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            this.btColor.BackColor = _bAssistant.GetRoomColor(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            this.nudZoneHeight.Value = Convert.ToDecimal(_bAssistant.GetRoomHeight(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value)) / 1000);
            cbZoneOwnZoneHeight.Checked = !_bAssistant.GetRoomHeightFromFloor(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            nudZoneHeight.Enabled = cbZoneOwnZoneHeight.Checked;
            this._actualShapeKind = this._actualShape.Kind;

            numValL.Value = Convert.ToDecimal(this._actualShape.Length1 / 1000.0);
            numValM.Value = Convert.ToDecimal(this._actualShape.Length2 / 1000.0);
            numValN.Value = Convert.ToDecimal(this._actualShape.Length3 / 1000.0);
            numValB.Value = Convert.ToDecimal(this._actualShape.Height1 / 1000.0);
            numValC.Value = Convert.ToDecimal(this._actualShape.Height2 / 1000.0);
            numValD.Value = Convert.ToDecimal(this._actualShape.Height3 / 1000.0);
            nudOffsetX.Value = Convert.ToDecimal(this._actualShape.OffsetX / 1000.0);
            nudOffsetY.Value = Convert.ToDecimal(this._actualShape.OffsetY / 1000.0);
            nudOffsetComplete.Value = Convert.ToDecimal(this._actualShape.OffsetComplete / 1000.0);
            nudOffsetZ.Value = Convert.ToDecimal(_bAssistant.GetRoomBaseHeight(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value)) / 1000.0);

            this.cbMirrorVertical.Checked = this._actualShape.MirrorVertical;
            this.cbMirrorHorizontal.Checked = this._actualShape.MirrorHorizontal;
            this.nudRotateRoom.Value = Convert.ToDecimal(this._actualShape.Rotate);
            // Selecting the gallery entry runs the shape handler, which sets _shapeChanged and may
            // adjust C and D. The next line clears the flag so that a plain load never counts as a
            // shape change.
            this.selectFloorShape.SelectedIndex = (int)_actualShapeKind;
            this._shapeChanged = false;
            this.cbZoneHasRoof.Checked = this._actualShape.HasRoof;

            this.btZoneEditRoof.Enabled = this.cbZoneHasRoof.Checked;
            this.nudMainRoofAngle.Enabled = this.cbZoneHasRoof.Checked;
            this.lRoofAngleLabel.Enabled = this.cbZoneHasRoof.Checked;
            // Set while the flag is still up, so nudMainRoofAngle_ValueChanged does not rewrite
            // the angles.
            this.nudMainRoofAngle.Value = this.GetMainRoofAngle();

            btZoneDelete.Enabled = nudActualRoom.Maximum > 1;

            // Lowered before the events are raised, so handlers that react to them find the form
            // editable again.
            roomUpdateActive = false;

            // Check room overlaps
            this.lRoomsOverlap.Visible = _bAssistant.OverlappingRoomsOnFloor(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));

            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.RoomLinksModified));
            // ShowRoom carries the room's ID as a string.
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.ShowRoom, _bAssistant.GetRoomID(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value)).ToString()));
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.GeoDataChanged));
}

        private decimal GetMainRoofAngle()
        {
            // Returns the first angle that is not 90. For example, [90, 45, 45] gives 45, and a
            // list that is empty or holds only 90s gives 30.
            foreach (var angle in this._actualShape.RoofAngles)
            {
                if (angle != 90)
                {
                    return Convert.ToDecimal(angle);
                }
            }

            return 30;
        }

        private void cmdCopyRoom_Execute(object sender, EventArgs e)
        {
            this.AddRoom(true, false);
        }

        private void cmdAddRoom_Execute(object sender, EventArgs e)
        {
            // When copy is false, AddRoom ignores geometryOnly.
            this.AddRoom(false, true);
        }

        private void cmdCopyRoomGeometryOnly_Execute(object sender, EventArgs e)
        {
            this.AddRoom(true, true);
        }

        /// <summary>
        /// The default -999 means the selected floor. AddFloor passes the new floor instead.
        /// </summary>
        private void AddRoom(bool copy, bool geometryOnly, int floorIndex = -999)
        {
            if (floorIndex == -999) floorIndex = Convert.ToInt32(nudActualFloor.Value);
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.DrawingMustBeStored));
            if (copy)
            {
                // Clones the loaded shape. Placed on the same floor it is shifted right by Length1
                // + OffsetX, for example 10000 + 2000 = 12000.
                var newShape = _actualShape.Clone();
                if (floorIndex == Convert.ToInt32(nudActualFloor.Value))
                {
                    newShape.OffsetX = _actualShape.Length1 + _actualShape.OffsetX; //shift new room so that it is adjacent to old and doesn't overlap
                }
                newShape.CreatePolygon();
                decimal roomHeight = cbZoneOwnZoneHeight.Checked ? nudZoneHeight.Value : numValFloorHeight.Value;
                // The name number is the selected floor's room count plus one, for example "… 2/4"
                // when floor 2 has 3 rooms. The source room and floor are passed, and the last
                // argument is true only for a full copy rather than a geometry-only one.
                _bAssistant.AddRoom(newShape, floorIndex, cbZone.Text, NorriRio.Properties.Resources.Str_Room + " " + floorIndex.ToString() + "/" + (nudActualRoom.Maximum + 1).ToString(), Convert.ToDouble(nudOffsetZ.Value * 1000), Convert.ToDouble(roomHeight * 1000), Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value), !geometryOnly);
            }
            else
            {
                // A new plain room is a 10000 × 7500 rectangle, shown as 10 and 7.5, without a
                // roof. It uses the first zone, base height 0, the floor height, and -1 as source
                // room and floor.
                var newShape = new Rectangle(10000, 7500);
                newShape.HasRoof = false;
                if (floorIndex == Convert.ToInt32(nudActualFloor.Value))
                {
                    newShape.OffsetX = _actualShape.Length1 + _actualShape.OffsetX;
                }
                newShape.CreatePolygon();
                _bAssistant.AddRoom(newShape, floorIndex, cbZone.Items[0].ToString(), NorriRio.Properties.Resources.Str_Room + " " + floorIndex.ToString() + "/" + (nudActualRoom.Maximum + 1).ToString(), 0, Convert.ToDouble(numValFloorHeight.Value * 1000), -1, -1, false);
            }
            nudActualRoom.Maximum = _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value));
            lNumRooms.Text = "/" + _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value)).ToString();
            // Selects the last room of the selected floor, which is the new room when it was added
            // there.
            nudActualRoom.Value = nudActualRoom.Maximum;
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.RoomLinksModified));
            // The load is run directly and then the write, so the new room's stored data go
            // through the same path as a manual edit.
            this.nudActualRoom_ValueChanged(null, null);
            this.WriteSingleRoomValues();
        }

        private void cbMirrorHorizontal_Click(object sender, EventArgs e)
        {

            // Both mirror buttons share this handler, and the write reads both Checked states.
            this.WriteSingleRoomValues();
        }

        private void nudRotateRoom_ValueChanged(object sender, EventArgs e)
        {

            this.WriteSingleRoomValues();

        }

        private void nudOffsetY_ValueChanged(object sender, EventArgs e)
        {

            this.WriteSingleRoomValues();
        }

        private void nudOffsetX_ValueChanged(object sender, EventArgs e)
        {

            this.WriteSingleRoomValues();
        }

        private void cbZoneHasRoof_CheckedChanged(object sender, EventArgs e)
        {
            // Writes first with the new HasRoof value, then enables or disables the roof controls
            // to match.
            this.WriteSingleRoomValues();
            this.btZoneEditRoof.Enabled = cbZoneHasRoof.Checked;
            this.nudMainRoofAngle.Enabled = cbZoneHasRoof.Checked;
            this.lRoofAngleLabel.Enabled = cbZoneHasRoof.Checked;
        }

        private void btZoneEditRoof_Click(object sender, EventArgs e)
        {
            // Cleared so that the write after the dialog keeps the roof angles the dialog set on
            // _actualShape, which it receives by reference.
            this._shapeChanged = false;
            RoofEditDlg newDlg = new RoofEditDlg(ref this._actualShape, _globals, nudMainRoofAngle.Value, _bAssistant.GetProjectNorthDirection());
            if (newDlg.ShowDialog() == DialogResult.OK)
                this.WriteSingleRoomValues();
        }

        private void nudMainRoofAngle_ValueChanged(object sender, EventArgs e)
        {
            if (roomUpdateActive) { return; }

            // Every angle that is not 90 takes the new value. For example, [90, 45, 30] with 40
            // becomes [90, 40, 40]. The write then carries them over while _shapeChanged is false.
            for (int angleIndex = 0; angleIndex < this._actualShape.RoofAngles.Count; angleIndex++)
            {
                if (this._actualShape.RoofAngles[angleIndex] != 90)
                {
                    this._actualShape.RoofAngles[angleIndex] = Convert.ToDouble(nudMainRoofAngle.Value);
                }
            }

            WriteSingleRoomValues();
        }

        private void btProjectSettings_Click(object sender, EventArgs e)
        {
            // Event handlers run synchronously, so any settings changed there are already in place
            // when the preview is redrawn.
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.EditProjectSettings));
            pbPreviewSmall.Image = _bAssistant.GetPreviewBitmap(
                Convert.ToInt32(nudActualRoom.Value),
                Convert.ToInt32(nudActualFloor.Value),
                pbPreviewSmall.Width,
                pbPreviewSmall.Height);
        }

        private void btColor_Click(object sender, EventArgs e)
        {
            System.Windows.Forms.ColorDialog newDlg = new ColorDialog();
            newDlg.Color = this.btColor.BackColor;
            if (newDlg.ShowDialog() == DialogResult.OK)
            {
                this.btColor.BackColor = newDlg.Color;
                this.WriteSingleRoomValues();
            }
        }

        private void cbZone_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only the two built-in zone names force a colour: red for heated and blue for
            // unheated. Any other zone keeps the current colour.
            if (cbZone.Text.Equals(NorriRio.Properties.Resources.Str_ZoneHeated))
                btColor.BackColor = Color.Red;
            if (cbZone.Text.Equals(NorriRio.Properties.Resources.Str_ZoneUnheated))
                btColor.BackColor = Color.Blue;
            this.WriteSingleRoomValues();
        }

        private void tbFloorName_TextChanged(object sender, EventArgs e)
        {
            // Skipped during a floor load, when the name box is filled from stored data.
            if (roomUpdateActive) { return; }
            _bAssistant.SetFloorName(Convert.ToInt32(nudActualFloor.Value), tbFloorName.Text);
        }

        private void btFloorDelete_Click(object sender, EventArgs e)
        {
            if (!this.AskReallyDelete(tbFloorName.Text))
                return;
            // The confirmation is asked first, so the last floor is refused only after the user
            // says Yes.
            if (_bAssistant.GetFloorCount() == 1)
            {
                KryptonMessageBox.Show(NorriRio.Properties.Resources.Msg_CantDeleteLastFloor, NorriRio.Properties.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            _bAssistant.DeleteFloor(Convert.ToInt32(nudActualFloor.Value));
            // Lowering Maximum also pulls nudActualFloor.Value down when it pointed past the new
            // last floor.
            nudActualFloor.Maximum = _bAssistant.GetFloorCount();
            lNumFloors.Text = "/" + _bAssistant.GetFloorCount().ToString();
            nudActualFloor_ValueChanged(null, null);
            // Called after the load has lowered the flag, so it writes the displayed height back
            // to the now-selected floor.
            numValFloorHeight_ValueChanged(null, null);
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.GeoDataChanged));
        }

        private void btZoneDelete_Click(object sender, EventArgs e)
        {
            if (!this.AskReallyDelete(tbRoomName.Text))
                return;
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.DrawingMustBeStored));
            _bAssistant.DeleteRoomBook(Convert.ToInt32(nudActualRoom.Value), Convert.ToInt32(nudActualFloor.Value));
            // Maximum shrinks to the remaining count, which pulls the selected room down when the
            // last one was deleted. The load then shows whichever room is selected.
            nudActualRoom.Maximum = _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value));
            lNumRooms.Text = "/" + _bAssistant.GetRoomCount(Convert.ToInt32(nudActualFloor.Value)).ToString();
            nudActualRoom_ValueChanged(null, null);
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.RoomLinksModified));
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.GeoDataChanged));
        }

        private bool AskReallyDelete(string elementToDelete)
        {
            // The element name is formatted into the resource message, and only Yes returns true.
            return (KryptonMessageBox.Show(string.Format(NorriRio.Properties.Resources.Msg_ReallyDelete, elementToDelete), NorriRio.Properties.Resources.Title_Hint, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes);

        }

        private void BuildingAForm_Shown(object sender, EventArgs e)
        {
            // The gallery handler runs once more for the loaded room, and its _shapeChanged is
            // cleared before any real write can use it.
            this.selectFloorShape_SelectedIndexChanged(null, null);
            _shapeChanged = false;
            _bAssistant.UpdateAllRooms();
            // Both flags must be cleared before the next call, or its write would take the
            // preview-only path.
            roomUpdateActive = false;
            initializing = false;
            // Used only to trigger one full write of the selected room.
            nudOffsetX_ValueChanged(null, null);
            SendEcoDBEvent(new EcoDBEventArgs(EcoDBEvent.GeoDataChanged));
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            // Runs when OK is clicked, before the OK DialogResult closes the dialog.
            _bAssistant.UpdateAllRooms();
        }

        private void cbZoneHeightFromFloor_CheckedChanged(object sender, EventArgs e)
        {
            this.WriteSingleRoomValues();
        }

        private void nudZoneHeight_ValueChanged(object sender, EventArgs e)
        {
            this.WriteSingleRoomValues();
        }

        private void nudOffsetZ_ValueChanged(object sender, EventArgs e)
        {
            this.WriteSingleRoomValues();
        }

        private void nudOffsetComplete_ValueChanged(object sender, EventArgs e)
        {
            this.WriteSingleRoomValues();
        }

        private void btAddZone_Click(object sender, EventArgs e)
        {
            // The input box starts at the heated zone name. Keeping it, or entering nothing, adds
            // no zone.
            var zoneName = KryptonInputBox.Show(NorriRio.Properties.Resources.Header_Name, btAddZone.Text, NorriRio.Properties.Resources.Str_ZoneHeated);
            if (zoneName != NorriRio.Properties.Resources.Str_ZoneHeated && !string.IsNullOrEmpty(zoneName))
            {
                _bAssistant.AddZone(zoneName);
                // The combo is refilled from the assistant, and the new name is selected. The zone
                // handler is then called directly so that colour and room data follow the new
                // zone.
                this.cbZone.Items.Clear();
                foreach (string zone in _bAssistant.GetZoneNames())
                {
                    this.cbZone.Items.Add(zone);
                }
                this.cbZone.Text = zoneName;
                this.cbZone_SelectedIndexChanged(sender, e);
            }
        }

        private void btRenameZone_Click(object sender, EventArgs e)
        {
            var zoneName = KryptonInputBox.Show(NorriRio.Properties.Resources.Header_Name, btRenameZone.Text, cbZone.Text);
            if (zoneName != cbZone.Text && !string.IsNullOrEmpty(zoneName))
            {
                // The list and selection are refreshed only when the assistant accepts the rename.
                if (_bAssistant.RenameZone(cbZone.Text, zoneName))
                {
                    this.cbZone.Items.Clear();
                    foreach (string zone in _bAssistant.GetZoneNames())
                    {
                        this.cbZone.Items.Add(zone);
                    }
                    this.cbZone.Text = zoneName;
                    this.cbZone_SelectedIndexChanged(sender, e);
                }
            }
        }

        #endregion // Rooms
    }
}
