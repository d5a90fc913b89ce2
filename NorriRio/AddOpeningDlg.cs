/*
 * Dialog for adding rectangular openings to one or more wall or roof areas, or for editing one
 * existing opening. Sizes come either from the metre values on the first navigator page or from a
 * percentage of the area on the second page, and _percentageMode records which page is selected.
 * The constructor that takes area rows leads to ExecuteDialog, and the one that takes an openings
 * row leads to ExecuteEditDialog. GetSingleOpeningPolygon builds one rectangle, and GetAllOpenings
 * places copies of it along the area, checks that they fit and builds the data rows. Every control
 * change re-runs GeneratePreview against _currentAreaRow.
 */
namespace NorriRio
{
    using Clipper;
    using ComponentFactory.Krypton.Navigator;
    using ComponentFactory.Krypton.Toolkit;
    using GeometryDB;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using System.Windows.Media.Media3D;

    public partial class AddOpeningDlg : KryptonForm
    {
        private Globals _globals;
        private List<GeometryDataSet.AreasRow> _areaRows;
        private GeometryDataSet _geoData;
        /// <summary>
        /// Text from which Globals reads the drag type, default opening size, U-value and display
        /// name.
        /// </summary>
        private string _energyParam;
        private bool _editMode;
        /// <summary>
        /// True while the percentage page is selected; all size calculations branch on it.
        /// </summary>
        private bool _percentageMode;
        /// <summary>
        /// Set only by the add constructor so that ValueChanged events fired during setup do not
        /// draw a preview while _currentAreaRow is still null.
        /// </summary>
        private bool _initializing;
        /// <summary>
        /// In add mode this changes on each pass of the ExecuteDialog loop; in edit mode it is the
        /// area that owns the edited opening.
        /// </summary>
        private GeometryDataSet.AreasRow _currentAreaRow;
        /// <summary>
        /// Set only by the edit constructor, so it is null in add mode.
        /// </summary>
        private GeometryDataSet.OpeningsRow _editOpenRow;

        /// <summary>
        /// Add mode: aRows lists the target areas, and param gives the default width, height and
        /// name.
        /// </summary>
        public AddOpeningDlg(Globals glob, List<GeometryDataSet.AreasRow> aRows, GeometryDataSet geoData, string param)
            : base()
        {
            InitializeComponent();
            _initializing = true;
            cbUseSettingForAll.Checked = false;
            // The shared-settings and roof checkboxes only matter when there is more than one area
            // to step through.
            cbUseSettingForAll.Visible = aRows.Count > 1;
            cbRoofAreasToo.Visible = aRows.Count > 1;
            _globals = glob;
            _areaRows = aRows;
            _geoData = geoData;
            _energyParam = param;
            _editMode = false;
            // Roof openings start with a parapet height of 0.
            if (_globals.GetDragDropTypeFromXML(param) == PrimitiveType.Roof)
            {
                nudParapetHeight.Value = 0;
            }
            // Assigning these values fires nud_ValueChanged, which _initializing turns into a
            // no-op.
            nudHeight.Value = Convert.ToDecimal(_globals.GetOpeningHeightFromEnergyParam(param));
            nudWidth.Value = Convert.ToDecimal(_globals.GetOpeningWidthFromEnergyParam(param));
            tbEnergyValue.Text = _globals.GetNameFromQuavolioDragEventString(_energyParam);
            // The opening name defaults to the energy parameter's display name.
            tbName.Text = tbEnergyValue.Text;
            _initializing = false;
        }

        /// <summary>
        /// Edit mode: count and spacing are hidden because exactly one opening is edited.
        /// </summary>
        public AddOpeningDlg(Globals glob, GeometryDataSet.OpeningsRow oRow)
            : base()
        {
            InitializeComponent();
            cbUseSettingForAll.Visible = false;
            cbRoofAreasToo.Visible = false;
            lCount.Visible = false;
            nudCount.Visible = false;
            lInnerDistance.Visible = false;
            nudInnerDistance.Visible = false;
            _globals = glob;
            // Area, data set and _editMode are assigned before the numeric values, because each
            // value assignment fires a preview that needs them.
            _currentAreaRow = oRow.AreasRow;
            _editOpenRow = oRow;
            _geoData = oRow.Table.DataSet as GeometryDataSet;
            _editMode = true;
            this.Text = lEditDialogCaption.Text;
            // Stored sizes are in millimetres and the controls show metres, e.g. 1200 mm becomes
            // 1.2.
            nudHeight.Value = Convert.ToDecimal(_editOpenRow.Height / 1000.0);
            nudWidth.Value = Convert.ToDecimal(_editOpenRow.Length / 1000.0);
            nudWallDistance.Value = Convert.ToDecimal(_editOpenRow.WallDistance / 1000.0);
            nudParapetHeight.Value = Convert.ToDecimal(_editOpenRow.ParapetHeight / 1000.0);
            // Percentage of the area taken by this opening, e.g. 2,000,000 * 100 / 10,000,000 =
            // 20; the result must lie within the control's Minimum and Maximum, or setting Value
            // throws.
            nudPercentage.Value = Convert.ToDecimal(_editOpenRow.BruttoArea * 100 / _currentAreaRow.BruttoArea);
            if (!oRow.GeoPropertiesRow.IsBuildingPartIDNull())
            {
                tbEnergyValue.Text = oRow.GeoPropertiesRow.BuildingPartsRow.Name;
            }
            else
            {
                tbEnergyValue.Text = Properties.Resources.Str_NoMapping;
            }
            tbName.Text = oRow.Name;
        }

        public void ExecuteEditDialog()
        {
            // Draws the preview once before showing, because the edit constructor sets no
            // page-change or size event after the area is known.
            GeneratePreview(_currentAreaRow);
            if (ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // Converts metres back to millimetres for storage.
                double distance = (double)nudWallDistance.Value * 1000;
                double width = (double)nudWidth.Value * 1000;
                double height = (double)nudHeight.Value * 1000;
                double parapet = (double)nudParapetHeight.Value * 1000;
                if (_percentageMode)
                {
                    // the sizes that GetSingleOpeningPolygon draws from the percentage
                    width = Math.Sqrt(_currentAreaRow.Length * _currentAreaRow.Length * Convert.ToDouble(nudPercentage.Value) / 100);
                    // Example for Length 4000, BruttoArea 10,000,000 and 20 %: width = sqrt(4000²
                    // * 0.2) ≈ 1788.9, height = 2,000,000 / 1788.9 ≈ 1118.0, and distance and
                    // parapet then centre the opening.
                    height = _currentAreaRow.BruttoArea / 100 * Convert.ToDouble(nudPercentage.Value) / width;
                    distance = _currentAreaRow.Length / 2 - width / 2;
                    parapet = _currentAreaRow.Height / 2 - height / 2;
                }

                Vector3D normalVec = Vector3D.Parse(_currentAreaRow.GeoPropertiesRow.NormalVector);
                Vector3D transVec = Vector3D.Parse(_currentAreaRow.GeoPropertiesRow.TransfromVector);
                Point3D refPoint = Point3D.Parse(_currentAreaRow.GeoPropertiesRow.ReferencePoint);
                _editOpenRow.BruttoArea = width * height;
                _editOpenRow.Name = tbName.Text;
                _editOpenRow.ParapetHeight = parapet;
                _editOpenRow.Height = height;
                _editOpenRow.Length = width;
                _editOpenRow.WallDistance = distance;
                // The polygon is rebuilt from the control values, not from the row fields set just
                // above.
                ClipperPolygon poly = GetSingleOpeningPolygon(_currentAreaRow);
                _editOpenRow.GeoPropertiesRow.Polygon = poly.ToXML();
                // Polygon triangulieren
                ArrayList tris = new ArrayList();
                // The reference point passed is shifted by one normal vector from the area's
                // reference point.
                tris = poly.Triangulate(normalVec, transVec, new Point3D(refPoint.X + normalVec.X, refPoint.Y + normalVec.Y, refPoint.Z + normalVec.Z));
                _editOpenRow.GeoPropertiesRow.Triangs3D = _geoData.SerializeArrayList(tris);
            }
        }

        /// <summary>
        /// Returns the new openings for all areas, or null if the user cancels any dialog.
        /// </summary>
        public List<GeometryDataSet.OpeningsRow> ExecuteDialog()
        {
            List<GeometryDataSet.OpeningsRow> rows = new List<GeometryDataSet.OpeningsRow>();

            // für jede gefundene Fläche
            foreach (GeometryDataSet.AreasRow aRow in _areaRows)
            {
                _currentAreaRow = aRow;
                // Once the shared-settings box is checked, the dialog is no longer shown for the
                // remaining areas. It starts unchecked, so the first area always shows it.
                if (!cbUseSettingForAll.Checked && ShowDialog() != DialogResult.OK)
                {
                    // GetAllOpenings has already added GeoProperties rows for earlier areas, so
                    // they are removed on cancel.
                    rows.ForEach(r => _geoData.GeoProperties.RemoveGeoPropertiesRow(r.GeoPropertiesRow));
                    return null;
                }

                // With shared settings on, roof planes are skipped unless the roof box is also
                // checked; this includes the area whose dialog was just confirmed.
                if (!(aRow.AreaTypeID == (int)Area.Types.Roofplane && !cbRoofAreasToo.Checked && cbUseSettingForAll.Checked))
                    rows.AddRange(GetAllOpenings(aRow));
            }
            return rows;
        }

        private void nudCount_ValueChanged(object sender, EventArgs e)
        {
            nud_ValueChanged(null, null);
            // The gap between windows only matters when there are two or more.
            nudInnerDistance.Enabled = nudCount.Value > 1;
        }

        private void nud_ValueChanged(object sender, EventArgs e)
        {
            GeneratePreview(_currentAreaRow);
        }

        private void pbPreview_SizeChanged(object sender, EventArgs e)
        {
            GeneratePreview(_currentAreaRow);
        }

        private void GeneratePreview(GeometryDataSet.AreasRow areaRow)
        {
            // Suppresses drawing while the add constructor is still assigning values.
            if (_initializing)
                return;

            GraphicsPath altPath = new GraphicsPath();
            GraphicsPath newPath = new GraphicsPath();
            altPath.AddPath(new ClipperPolygon(areaRow.GeoPropertiesRow.Polygon).ToGraphicsPath(), false);
            if (_percentageMode)
            {
                // BruttoArea is in mm², so dividing by 1000 twice gives m², e.g. 10,000,000
                // becomes 10.00.
                tbAreaArea.Text = (Math.Round(areaRow.BruttoArea / 1000.0 / 1000.0, 2)).ToString(_globals.OutPutFormat);
                tbOpeningArea.Text = (Math.Round((GetSingleOpeningPolygon(areaRow).Area / 1000.0 / 1000.0), 2)).ToString(_globals.OutPutFormat);
            }

            if (!_editMode)
            {
                // previewOnly keeps windows that do not fit, so they still appear in the drawing
                // alongside the warning label.
                List<GeometryDataSet.OpeningsRow> rows = GetAllOpenings(areaRow, true);
                foreach (GeometryDataSet.OpeningsRow row in rows)
                {
                    ClipperPolygon poly = new ClipperPolygon(row.GeoPropertiesRow.Polygon);
                    newPath.AddPath(poly.ToGraphicsPath(), false);
                    // GetAllOpenings adds a GeoProperties row for each candidate, so each one is
                    // removed right after its outline is copied into the preview path.
                    _geoData.GeoProperties.RemoveGeoPropertiesRow(row.GeoPropertiesRow);
                }
                // New openings are drawn separately from the area outline and the existing
                // windows.
                pbPreview.Image = _globals.Get2DGraphicsBitmap(pbPreview.Width, pbPreview.Height, altPath, GetExistingWindows(areaRow), newPath);
            }
            else
            {
                // In edit mode the existing windows are merged into the area outline, and the
                // edited opening is drawn from the current control values.
                GraphicsPath windows = GetExistingWindows(areaRow);
                if (windows != null)
                    altPath.AddPath(windows, false);
                pbPreview.Image = _globals.Get2DGraphicsBitmap(pbPreview.Width, pbPreview.Height, altPath, GetSingleOpeningPolygon(_currentAreaRow).ToGraphicsPath(), null);
            }
        }

        /// <summary>
        /// Collects outlines of this area's openings that are not marked deleted, returning null
        /// rather than an empty path when none are found. In edit mode the opening being edited is
        /// left out, because its new shape is drawn separately.
        /// </summary>
        private GraphicsPath GetExistingWindows(GeometryDataSet.AreasRow areaRow)
        {
            GraphicsPath result = new GraphicsPath();
            bool none = true;
            foreach (GeometryDataSet.OpeningsRow row in _geoData.Openings)
                if (row.AreaID == areaRow.AreaID && !row.GeoPropertiesRow.Deleted)
                    if (!_editMode || row.OpeningID != _editOpenRow.OpeningID)
                    {
                        ClipperPolygon poly = new ClipperPolygon(row.GeoPropertiesRow.Polygon);
                        result.AddPath(poly.ToGraphicsPath(), false);
                        none = false;
                    }
            if (none) return null;
            return result;
        }

        /// <summary>
        /// Builds one width × height rectangle in the area's 2D plane, raised to the lower edge of
        /// the area outline plus the parapet height. The horizontal offset is applied here only in
        /// edit mode; in add mode GetAllOpenings shifts each copy.
        /// </summary>
        private ClipperPolygon GetSingleOpeningPolygon(GeometryDataSet.AreasRow areaRow)
        {
            double distance;
            double width;
            double height;
            double parapet;
            double percentage;
            double area;
            if (_percentageMode)
            {
                percentage = Convert.ToDouble(nudPercentage.Value);
                area = areaRow.BruttoArea / 100 * percentage;
                width = Math.Sqrt(areaRow.Length * areaRow.Length * percentage / 100);
                height = area / width;

                distance = areaRow.Length / 2 - width / 2;
                parapet = areaRow.Height / 2 - height / 2;
            }
            else
            {
                distance = (double)nudWallDistance.Value * 1000; // convert to mm
                width = (double)nudWidth.Value * 1000;
                height = (double)nudHeight.Value * 1000;
                parapet = (double)nudParapetHeight.Value * 1000;
            }

            ClipperPolygon area_poly = new ClipperPolygon(areaRow.GeoPropertiesRow.Polygon);
            ClipperPolygon window = new ClipperPolygon();
            List<IntPoint> poly = new List<IntPoint>();
            poly.Add(window.IntPointFromDouble(0, 0));
            poly.Add(window.IntPointFromDouble(width, 0));
            poly.Add(window.IntPointFromDouble(width, height));
            poly.Add(window.IntPointFromDouble(0, height));
            window.PolyPoly.Add(poly);
            // Only outer walls, inner walls and roof planes with a transform vector get an
            // opening; any other area yields null.
            if (areaRow.AreaTypeID != (int)Area.Types.OuterWall &&
                areaRow.AreaTypeID != (int)Area.Types.InnerWall &&
                areaRow.AreaTypeID != (int)Area.Types.Roofplane)
                return null;
            if (areaRow.GeoPropertiesRow.IsTransfromVectorNull())
                return null;
            // Min of top and bottom picks the lower edge whichever way the extents are stored.
            window.Translate(0, Math.Min(area_poly.Extents.bottom, area_poly.Extents.top) + parapet);
            if (_editMode)
                window.Translate(distance, 0);
            return window;
        }

        /// <summary>
        /// Places count openings side by side from the area's left edge, checks each against the
        /// area outline, and builds openings rows with their GeoProperties rows. Each GeoProperties
        /// row is added to its table at once; each openings row is created but not added to the
        /// Openings table here.
        /// </summary>
        private List<GeometryDataSet.OpeningsRow> GetAllOpenings(GeometryDataSet.AreasRow areaRow, bool previewOnly = false)
        {
            // Reset on each call so the warning reflects only the latest layout.
            lOpeningDoesntFit.Visible = false;
            double distance;
            double width;
            double height;
            double gap;
            double parapet;
            int count;
            if (_percentageMode)
            {
                // Percentage mode always yields a single centred opening.
                count = 1;
                gap = 0;
                double percentage = Convert.ToDouble(nudPercentage.Value);
                double area = areaRow.BruttoArea / 100 * percentage;
                width = Math.Sqrt(areaRow.Length * areaRow.Length * percentage / 100);
                height = area / width;

                distance = areaRow.Length / 2 - width / 2;
                parapet = areaRow.Height / 2 - height / 2;
            }
            else
            {
                distance = (double)nudWallDistance.Value * 1000; // convert to mm
                width = (double)nudWidth.Value * 1000;
                height = (double)nudHeight.Value * 1000;
                gap = (double)nudInnerDistance.Value * 1000;
                parapet = (double)nudParapetHeight.Value * 1000;
                count = (int)nudCount.Value;
            }

            Vector3D normalVec = Vector3D.Parse(areaRow.GeoPropertiesRow.NormalVector);
            Vector3D transVec = Vector3D.Parse(areaRow.GeoPropertiesRow.TransfromVector);
            Point3D refPoint = Point3D.Parse(areaRow.GeoPropertiesRow.ReferencePoint);
            ClipperPolygon area_poly = new ClipperPolygon(areaRow.GeoPropertiesRow.Polygon);
            // Horizontal positions are measured from the left edge of the area outline.
            double areaLeft = area_poly.Extents.left;

            List<GeometryDataSet.OpeningsRow> result = new List<GeometryDataSet.OpeningsRow>();

            // für jedes zu erstellende Fenster
            for (int i = 0; i < count; i++)
            {
                // Example: left 0, distance 1000, width 1200, gap 1000 gives windows at 1000, 3200
                // and 5400.
                double windowDistance = areaLeft + distance + i * (gap + width);
                ClipperPolygon window = GetSingleOpeningPolygon(areaRow);
                window.Translate(windowDistance, 0);
                // Untersuchen, ob neues Fenster die Fassade nicht verlässt
                ClipperPolygon intersect = area_poly.Intersect(window);
                // Fensteröffnung passt: Abweichung von maximal 1%
                if (intersect.Area < window.Area * 0.99)
                {
                    // Outside preview the loop stops here, so this window and all later ones are
                    // dropped while earlier ones are kept.
                    lOpeningDoesntFit.Visible = true;
                    if (!previewOnly)
                        break;
                }

                // Neuen Öffnungs-Datensatz erstellen
                GeometryDataSet.OpeningsRow orow = _geoData.Openings.NewOpeningsRow();
                // The CAD ID is taken from the new row's opening ID.
                orow.CadID = orow.OpeningID;
                orow.AreaID = areaRow.AreaID;
                orow.AreasRow = areaRow;
                orow.BruttoArea = width * height;
                orow.Name = tbName.Text;
                GeometryDataSet.GeoPropertiesRow geo = _geoData.GeoProperties.NewGeoPropertiesRow();
                orow.GeoPropertiesRow = geo;
                orow.GeoPropertyID = geo.GeoPropertyID;
                // The GeoProperties row is added to its table here, which is why callers remove it
                // on cancel or after a preview.
                _geoData.GeoProperties.AddGeoPropertiesRow(geo);
                geo.NormalVector = normalVec.ToString(_globals.NumberFormat);
                geo.TransfromVector = transVec.ToString(_globals.NumberFormat);
                geo.ReferencePoint = refPoint.ToString(_globals.NumberFormat);
                geo.Polygon = window.ToXML();
                // Polygon triangulieren
                ArrayList tris = new ArrayList();
                tris = window.Triangulate(normalVec, transVec, new Point3D(refPoint.X + normalVec.X, refPoint.Y + normalVec.Y, refPoint.Z + normalVec.Z));
                geo.Triangs3D = _geoData.SerializeArrayList(tris);
                orow.Height = height;
                orow.Length = width;
                orow.Orientation = areaRow.Orientation;
                orow.OrientationString = areaRow.OrientationString;
                orow.ParapetHeight = parapet;
                orow.RoomBookID = areaRow.RoomBookID;
                orow.RoomBooksRow = areaRow.RoomBooksRow;
                orow.UValue = _globals.GetUValueFromEnergyParam(_energyParam);
                orow.GValue = "0";
                orow.GlassFactor = "0";
                // WallDistance stores the absolute offset, including the area's left edge and the
                // stepping, not the entered distance.
                orow.WallDistance = windowDistance;

                result.Add(orow);
            }
            return result;
        }

        private void dnAddOpening_SelectedPageChanged(object sender, EventArgs e)
        {
            // The selected page alone decides which sizing mode every later calculation uses.
            _percentageMode = dnAddOpening.SelectedPage == pageWithPercent;
            GeneratePreview(_currentAreaRow);
        }

        private void nudPercentage_ValueChanged(object sender, EventArgs e)
        {
            GeneratePreview(_currentAreaRow);
        }
    }
}
