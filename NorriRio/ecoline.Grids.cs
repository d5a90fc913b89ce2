/*
 * Builds the columns of seven data grids on the form and formats their cells as they are painted.
 * SetDataGrids binds each grid to a binding source, clears its columns and adds hand-made ones.
 * Each data column is named after the dataset column it shows, and each image column is named
 * "Icon". The CellFormatting handlers for openings, areas and rooms rely on those names to pick
 * the cells to rewrite. They turn stored numbers into scaled two-decimal text, type ids into icons
 * with tooltips and neighbour ids into room names, and they colour rows by deleted or
 * building-part state.
 */
using ClipperWrapper;
using ComponentFactory.Krypton.Toolkit;
using GeoModel3D;
using GeometryDB;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace NorriRio{
public partial class ecoline : KryptonForm{

		/// <summary>
		/// Can be called again: every grid is cleared before its columns are added, so columns
		/// don't pile up. Turning off AutoGenerateColumns keeps the bound tables from adding a
		/// column per field, so each grid shows only the columns added here, in the order they are
		/// added.
		/// </summary>
		private void SetDataGrids(){
			
			//Raumübersicht
			this.dgvRooms.AutoGenerateColumns = false;
			// Clearing before the DataSource is set leaves the grid with no columns while it
			// binds; with AutoGenerateColumns already off, binding adds none.
			this.dgvRooms.Columns.Clear();
			// Rows come from the shared binding source in geoData, so the grid shows that source's
			// current filter and sort.
			this.dgvRooms.DataSource = this.geoData.BindingSourceRooms;
			this.dgvRooms.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvRooms.AllowUserToResizeColumns = true;
			this.dgvRooms.MultiSelect = true;
			this.dgvRooms.ReadOnly = true;
			this.dgvRooms.AllowUserToDeleteRows = false;
			
			// Every text column uses the same pattern: DataPropertyName binds the value, and Name
			// is set to the same dataset column name so dgvRooms_CellFormatting can find the
			// column by comparing names.
			DataGridViewColumn c_zName = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zName.DataPropertyName = this.geoData.RoomBooks.NameColumn.ColumnName;
			c_zName.Name = this.geoData.RoomBooks.NameColumn.ColumnName;
			c_zName.HeaderText = global::NorriRio.Properties.Resources.Header_Name;
			this.dgvRooms.Columns.Add(c_zName);
			
			DataGridViewColumn c_zHeight = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zHeight.DataPropertyName = this.geoData.RoomBooks.HeightColumn.ColumnName;
			c_zHeight.Name = this.geoData.RoomBooks.HeightColumn.ColumnName;
			c_zHeight.HeaderText = global::NorriRio.Properties.Resources.Header_Height;
			this.dgvRooms.Columns.Add(c_zHeight);
			
			DataGridViewColumn c_zBArea = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zBArea.DataPropertyName = this.geoData.RoomBooks.BruttoAreaColumn.ColumnName;
			c_zBArea.Name = this.geoData.RoomBooks.BruttoAreaColumn.ColumnName;
			c_zBArea.HeaderText = global::NorriRio.Properties.Resources.Header_BruttoArea;
			this.dgvRooms.Columns.Add(c_zBArea);
			
			DataGridViewColumn c_zVolume = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zVolume.DataPropertyName = this.geoData.RoomBooks.BruttoVolumeColumn.ColumnName;
			c_zVolume.Name = this.geoData.RoomBooks.BruttoVolumeColumn.ColumnName;
			c_zVolume.HeaderText = global::NorriRio.Properties.Resources.Header_BruttoVolume;
			this.dgvRooms.Columns.Add(c_zVolume);
			
			DataGridViewColumn c_zLength = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zLength.DataPropertyName = this.geoData.RoomBooks.LengthColumn.ColumnName;
			c_zLength.Name = this.geoData.RoomBooks.LengthColumn.ColumnName;
			c_zLength.HeaderText = global::NorriRio.Properties.Resources.Header_Length;
			this.dgvRooms.Columns.Add(c_zLength);
			
			DataGridViewColumn c_zWidth = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zWidth.DataPropertyName = this.geoData.RoomBooks.WidthColumn.ColumnName;
			c_zWidth.Name = this.geoData.RoomBooks.WidthColumn.ColumnName;
			c_zWidth.HeaderText = global::NorriRio.Properties.Resources.Header_Width;
			this.dgvRooms.Columns.Add(c_zWidth);
			
			// Column Selection
            DataGridViewColumnSelector dgvColumnSelectorRooms = new DataGridViewColumnSelector(this.dgvRooms);

			//Flächenübersicht
			this.dgvAreas.AutoGenerateColumns = false;
			this.dgvAreas.Columns.Clear();
			this.dgvAreas.DataSource = this.geoData.BindingSourceAreas;
			this.dgvAreas.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvAreas.MultiSelect = true;
			this.dgvAreas.ReadOnly = true;
			this.dgvAreas.AllowUserToDeleteRows = false;
			
			// The false argument means cell values are treated as Image objects rather than Icon
			// objects, which matches the bitmaps dgvAreas_CellFormatting puts into e.Value.
			DataGridViewImageColumn c_aType = new DataGridViewImageColumn(false);
			// The column binds to the area type id, but dgvAreas_CellFormatting replaces the shown
			// value with an icon. It looks for the column by the literal name "Icon", not by the
			// dataset column name, so this Name must stay "Icon".
			c_aType.DataPropertyName = this.geoData.Areas.AreaTypeIDColumn.ColumnName;
            c_aType.Name = "Icon";
            // No fallback image, so a cell shows nothing until the formatting handler supplies a
            // bitmap.
            c_aType.Image = null;
            c_aType.HeaderText = global::NorriRio.Properties.Resources.Header_Type;
            // Image columns aren't sortable by default; Automatic lets a header click sort this
            // column.
            c_aType.SortMode = DataGridViewColumnSortMode.Automatic;
            c_aType.ReadOnly = true;
            this.dgvAreas.Columns.Add(c_aType);
			
			DataGridViewColumn c_aName = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aName.DataPropertyName = this.geoData.Areas.NameColumn.ColumnName;
			c_aName.Name = this.geoData.Areas.NameColumn.ColumnName;
			c_aName.HeaderText = global::NorriRio.Properties.Resources.Header_Name;
			c_aName.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aName);
			
			// The UniqueID and CadID columns exist only when the beta-features setting is on.
			// Their headers are fixed text rather than resource strings.
			if(_globals.AppSettings.App_BetaFeatures){
	            DataGridViewColumn c_aUID = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
	            c_aUID.DataPropertyName = this.geoData.Areas.UniqueIDColumn.ColumnName;
	            c_aUID.Name = this.geoData.Areas.UniqueIDColumn.ColumnName;
	            c_aUID.HeaderText = "UniqueID";
	            c_aUID.ReadOnly = true;
	            this.dgvAreas.Columns.Add(c_aUID);
	
				DataGridViewColumn c_aCadID = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
	            c_aCadID.DataPropertyName = this.geoData.Areas.CadIDColumn.ColumnName;
	            c_aCadID.Name = this.geoData.Areas.CadIDColumn.ColumnName;
	            c_aCadID.HeaderText = "CadID";
	            c_aCadID.ReadOnly = true;
	            this.dgvAreas.Columns.Add(c_aCadID);
			}
			
			// The bound value is a room id, with -1 marking the outside. dgvAreas_CellFormatting
			// swaps it for text, so the column name must stay equal to NeighborRoomIDColumn's
			// name.
			DataGridViewColumn c_aNeighbor = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aNeighbor.DataPropertyName = this.geoData.Areas.NeighborRoomIDColumn.ColumnName;
			c_aNeighbor.Name = this.geoData.Areas.NeighborRoomIDColumn.ColumnName;
			c_aNeighbor.HeaderText = global::NorriRio.Properties.Resources.Header_Neighbor;
			c_aNeighbor.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aNeighbor);
			
			DataGridViewColumn c_aBArea = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aBArea.DataPropertyName = this.geoData.Areas.BruttoAreaColumn.ColumnName;
			c_aBArea.Name = this.geoData.Areas.BruttoAreaColumn.ColumnName;
			c_aBArea.HeaderText = global::NorriRio.Properties.Resources.Header_BruttoArea;
			c_aBArea.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aBArea);
			
			DataGridViewColumn c_aLength = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aLength.DataPropertyName = this.geoData.Areas.LengthColumn.ColumnName;
			c_aLength.Name = this.geoData.Areas.LengthColumn.ColumnName;
			c_aLength.HeaderText = global::NorriRio.Properties.Resources.Header_Length;
			c_aLength.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aLength);
			
			DataGridViewColumn c_aHeight = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aHeight.DataPropertyName = this.geoData.Areas.HeightColumn.ColumnName;
			c_aHeight.Name = this.geoData.Areas.HeightColumn.ColumnName;
			c_aHeight.HeaderText = global::NorriRio.Properties.Resources.Header_Height;
			c_aHeight.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aHeight);
			
			DataGridViewColumn c_aInclination = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aInclination.DataPropertyName = this.geoData.Areas.InclinationColumn.ColumnName;
			c_aInclination.Name = this.geoData.Areas.InclinationColumn.ColumnName;
			c_aInclination.HeaderText = global::NorriRio.Properties.Resources.Header_Inclination;
			c_aInclination.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aInclination);
			
			DataGridViewColumn c_aOrien = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aOrien.DataPropertyName = this.geoData.Areas.OrientationStringColumn.ColumnName;
			c_aOrien.Name = this.geoData.Areas.OrientationStringColumn.ColumnName;
			c_aOrien.HeaderText = global::NorriRio.Properties.Resources.Header_Orientation;
			c_aOrien.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aOrien);
			
			DataGridViewColumn c_aUvalue = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aUvalue.DataPropertyName = this.geoData.Areas.UValueColumn.ColumnName;
			c_aUvalue.Name = this.geoData.Areas.UValueColumn.ColumnName;
			c_aUvalue.HeaderText = global::NorriRio.Properties.Resources.Header_UValue;
			// Unlike the other area columns, this one is left editable at column level, while the
			// grid itself is set ReadOnly above.
			c_aUvalue.ReadOnly = false;
			this.dgvAreas.Columns.Add(c_aUvalue);
			
			DataGridViewColumn c_aParam1 = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_aParam1.DataPropertyName = this.geoData.Areas.EnergyParam1Column.ColumnName;
			c_aParam1.Name = this.geoData.Areas.EnergyParam1Column.ColumnName;
			c_aParam1.HeaderText = global::NorriRio.Properties.Resources.Header_EnergyVal;
			c_aParam1.ReadOnly = true;
			this.dgvAreas.Columns.Add(c_aParam1);
			
			// Column Selection
            DataGridViewColumnSelector dgvColumnSelectorAreas = new DataGridViewColumnSelector(this.dgvAreas);

			//Stockwerkübersicht
			this.dgvFloors.AutoGenerateColumns = false;
			this.dgvFloors.Columns.Clear();
			this.dgvFloors.DataSource = this.geoData.BindingSourceFloors;
			this.dgvFloors.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvFloors.MultiSelect = true;
			this.dgvFloors.ReadOnly = true;
			this.dgvFloors.AllowUserToDeleteRows = false;
			
			DataGridViewColumn c_fIndex = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_fIndex.DataPropertyName = this.geoData.Floors.IndexColumn.ColumnName;
			c_fIndex.Name = this.geoData.Floors.IndexColumn.ColumnName;
			c_fIndex.HeaderText = global::NorriRio.Properties.Resources.Header_Index;
			this.dgvFloors.Columns.Add(c_fIndex);
			// Sorting is only possible once the column is in the grid, so this call comes after
			// Columns.Add. It sorts floors by index, highest first.
			this.dgvFloors.Sort(c_fIndex, System.ComponentModel.ListSortDirection.Descending);
			
			DataGridViewColumn c_fName = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_fName.DataPropertyName = this.geoData.Floors.NameColumn.ColumnName;
			c_fName.Name = this.geoData.Floors.NameColumn.ColumnName;
			c_fName.HeaderText = global::NorriRio.Properties.Resources.Header_Name;
			this.dgvFloors.Columns.Add(c_fName);
			
			DataGridViewColumn c_fHeight = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_fHeight.DataPropertyName = this.geoData.Floors.HeightColumn.ColumnName;
			c_fHeight.Name = this.geoData.Floors.HeightColumn.ColumnName;
			c_fHeight.HeaderText = global::NorriRio.Properties.Resources.Header_Height;
			this.dgvFloors.Columns.Add(c_fHeight);

			//Zonenübersicht
			this.dgvZones.AutoGenerateColumns = false;
			this.dgvZones.Columns.Clear();
			this.dgvZones.DataSource = this.geoData.BindingSourceZones;
			this.dgvZones.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvZones.AllowUserToDeleteRows = false;
			
			DataGridViewColumn c_zoName = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_zoName.DataPropertyName = this.geoData.Zones.NameColumn.ColumnName;
			c_zoName.Name = this.geoData.Zones.NameColumn.ColumnName;
			c_zoName.HeaderText = global::NorriRio.Properties.Resources.Header_Name;
			this.dgvZones.Columns.Add(c_zoName);
			
			// Bound to HeatedColumn, so each check box shows that row's value.
			DataGridViewCheckBoxColumn c_zoHeat = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewCheckBoxColumn();
			c_zoHeat.DataPropertyName = this.geoData.Zones.HeatedColumn.ColumnName;
			c_zoHeat.Name = this.geoData.Zones.HeatedColumn.ColumnName;
			c_zoHeat.HeaderText = global::NorriRio.Properties.Resources.Header_Heated;
			this.dgvZones.Columns.Add(c_zoHeat);
			
			DataGridViewCheckBoxColumn c_zoImport = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewCheckBoxColumn();
			c_zoImport.DataPropertyName = this.geoData.Zones.ImportColumn.ColumnName;
			c_zoImport.Name = this.geoData.Zones.ImportColumn.ColumnName;
			c_zoImport.HeaderText = global::NorriRio.Properties.Resources.Header_Import;
			this.dgvZones.Columns.Add(c_zoImport);
			
			//Raumgruppenübersicht
			this.dgvSets.AutoGenerateColumns = false;
			this.dgvSets.Columns.Clear();
			
			// Unlike the other grids, the sets grid's Icon column gets no image from any handler
			// shown here, so it relies on formatting done elsewhere.
			this.dgvSets.DataSource = this.geoData.BindingSourceSets;
			
			this.dgvSets.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvSets.MultiSelect = true;
			this.dgvSets.ReadOnly = true;
			this.dgvSets.AllowUserToDeleteRows = false;
			
			DataGridViewImageColumn rmg_Type = new DataGridViewImageColumn(false);
			rmg_Type.DataPropertyName = this.geoData.Sets.SetTypeColumn.ColumnName;
            rmg_Type.Name = "Icon";
            rmg_Type.Image = null;
            rmg_Type.HeaderText = global::NorriRio.Properties.Resources.Header_Type;
            rmg_Type.SortMode = DataGridViewColumnSortMode.Automatic;
            this.dgvSets.Columns.Add(rmg_Type);
			
			DataGridViewColumn rmg_Name = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			rmg_Name.DataPropertyName = this.geoData.Sets.NameColumn.ColumnName;
			rmg_Name.Name = this.geoData.Sets.NameColumn.ColumnName;
			rmg_Name.HeaderText = global::NorriRio.Properties.Resources.Header_Name;
			this.dgvSets.Columns.Add(rmg_Name);
			
			//Mappingübersicht
			this.dgvMappings.AutoGenerateColumns = false;
			this.dgvMappings.Columns.Clear();
			
			// Bound to ActualMappingSource rather than a geoData binding source. Its columns use
			// the literal property names "Type" and "Name", so that source must expose members
			// with those names.
			this.dgvMappings.DataSource = ActualMappingSource;
			
			this.dgvMappings.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvMappings.MultiSelect = true;
			this.dgvMappings.ReadOnly = true;
			this.dgvMappings.AllowUserToDeleteRows = false;
			
			DataGridViewImageColumn m_Type = new DataGridViewImageColumn(false);
			m_Type.DataPropertyName = "Type";
            m_Type.Name = "Icon";
            m_Type.Image = null;
            m_Type.HeaderText = global::NorriRio.Properties.Resources.Header_Type;
            m_Type.SortMode = DataGridViewColumnSortMode.Automatic;
            this.dgvMappings.Columns.Add(m_Type);
			
			DataGridViewColumn m_Name = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			m_Name.DataPropertyName = "Name";
			// Here the column's Name is the localized header text, not the bound property name, so
			// any lookup by name depends on the current resource language.
			m_Name.Name = global::NorriRio.Properties.Resources.Header_EnergyVal;
			m_Name.HeaderText = global::NorriRio.Properties.Resources.Header_EnergyVal;
			this.dgvMappings.Columns.Add(m_Name);
			
			//Openingsübersicht
			this.dgvOpenings.AutoGenerateColumns = false;
			this.dgvOpenings.Columns.Clear();
			this.dgvOpenings.DataSource = this.geoData.BindingSourceOpenings;
			this.dgvOpenings.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dgvOpenings.MultiSelect = true;
			this.dgvOpenings.ReadOnly = true;
			this.dgvOpenings.AllowUserToDeleteRows = false;
			
			
			
			DataGridViewImageColumn o_type = new DataGridViewImageColumn(false);
            o_type.Name = "Icon";
            o_type.Image = null;
            // A fixed width is given, but the grid's Fill auto-size mode set above still applies
            // to it.
            o_type.Width = 40;
			// As with the areas grid, the bound type id is replaced by an icon in
			// dgvOpenings_CellFormatting, which finds the column by the name "Icon".
			o_type.DataPropertyName = this.geoData.Openings.AreaTypeIDColumn.ColumnName;
            o_type.HeaderText = global::NorriRio.Properties.Resources.Header_Type;
            o_type.SortMode = DataGridViewColumnSortMode.Automatic;
            o_type.ReadOnly = true;
            this.dgvOpenings.Columns.Add(o_type);
			
			DataGridViewColumn o_Name = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			o_Name.DataPropertyName = this.geoData.Openings.NameColumn.ColumnName;
			o_Name.Name = this.geoData.Openings.NameColumn.ColumnName;
			o_Name.HeaderText = global::NorriRio.Properties.Resources.Header_Name;
			o_Name.ReadOnly = false;
			this.dgvOpenings.Columns.Add(o_Name);
			
			DataGridViewColumn o_BArea = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			o_BArea.DataPropertyName = this.geoData.Openings.BruttoAreaColumn.ColumnName;
			o_BArea.Name = this.geoData.Openings.BruttoAreaColumn.ColumnName;
			o_BArea.HeaderText = global::NorriRio.Properties.Resources.Header_BruttoArea;
			o_BArea.ReadOnly = true;
			this.dgvOpenings.Columns.Add(o_BArea);
			
			DataGridViewColumn o_length = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			o_length.DataPropertyName = this.geoData.Openings.LengthColumn.ColumnName;
			o_length.Name = this.geoData.Openings.LengthColumn.ColumnName;
			// The header is the width text while the bound value is the length field;
			// dgvOpenings_CellFormatting scales it by 1000 like the height.
			o_length.HeaderText = global::NorriRio.Properties.Resources.Header_Width;
			o_length.ReadOnly = true;
			this.dgvOpenings.Columns.Add(o_length);
			
			DataGridViewColumn o_height = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			o_height.DataPropertyName = this.geoData.Openings.HeightColumn.ColumnName;
			o_height.Name = this.geoData.Openings.HeightColumn.ColumnName;
			o_height.HeaderText = global::NorriRio.Properties.Resources.Header_Height;
			o_height.ReadOnly = true;
			this.dgvOpenings.Columns.Add(o_height);
			
			DataGridViewColumn o_Orien = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			o_Orien.DataPropertyName = this.geoData.Openings.OrientationStringColumn.ColumnName;
			o_Orien.Name = this.geoData.Openings.OrientationStringColumn.ColumnName;
			o_Orien.HeaderText = global::NorriRio.Properties.Resources.Header_Orientation;
			o_Orien.ReadOnly = true;
			this.dgvOpenings.Columns.Add(o_Orien);
			
			DataGridViewColumn c_oParam1 = new ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn();
			c_oParam1.DataPropertyName = this.geoData.Openings.EnergyParam1Column.ColumnName;
			c_oParam1.Name = this.geoData.Openings.EnergyParam1Column.ColumnName;
			c_oParam1.HeaderText = global::NorriRio.Properties.Resources.Header_EnergyVal;
			c_oParam1.ReadOnly = true;
			this.dgvOpenings.Columns.Add(c_oParam1);
			
			// Column Selection
            DataGridViewColumnSelector dgvColumnSelectorOpenings = new DataGridViewColumnSelector(this.dgvOpenings);
		}
		
		/// <summary>
		/// Handles cell formatting for the openings grid. It colours the row by state, sets the
		/// type icon and tooltip, then rewrites the numeric area, length and height cells as scaled
		/// text.
		/// </summary>
		private void dgvOpenings_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e){
			// Skipped until startup is finished, so formatting doesn't run while the grids and
			// data are still being set up.
			if(!this.startupFinished)
				return;

			// A negative row index is a header cell, which has no bound row.
			if(e.RowIndex<0)
				return;
			
			//Colouring Cells
			var r = this.dgvOpenings.Rows[e.RowIndex];
			// Assumes every bound item is a DataRowView over an OpeningsRow. The linked
			// GeoPropertiesRow then carries the deleted flag and the building-part id.
			var row = (r.DataBoundItem as System.Data.DataRowView).Row as GeometryDataSet.OpeningsRow;
			if(row.GeoPropertiesRow.Deleted){
				e.CellStyle.BackColor = Color.Red;
			}
			
			// Runs after the deleted check, so a row that is both deleted and tied to a building
			// part ends up in HighlightColor, not red.
			if(!(row.GeoPropertiesRow.IsBuildingPartIDNull())){
				e.CellStyle.BackColor = HighlightColor;
			}
			
			// The icon comes from the related AreaTypesRow rather than from e.Value. The tooltip
			// is set on the cell itself, so it stays after this event returns.
			if(this.dgvOpenings.Columns[e.ColumnIndex].Name.Equals("Icon")&&this.dgvOpenings.Rows[e.RowIndex].DataBoundItem!=null){
				switch(row.AreaTypesRow.AreaTypeID){
					case (int)Area.Types.Door:
						e.Value = global::NorriRio.Properties.Resources.door_small;
						this.dgvOpenings.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_Door;
						break;
					case (int)Area.Types.Window:
						e.Value = global::NorriRio.Properties.Resources.window_small;
						this.dgvOpenings.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_Window;
						break;
					default:
						// An unknown type gets the unknown icon but no tooltip, so any tooltip set
						// on that cell before stays as it was.
						e.Value = global::NorriRio.Properties.Resources.unknown_small;
						break;
				}
			}
			
			// Icon cells already hold a bitmap here. Null or empty values are left as they are, so
			// the casts below never see them.
			if(e.Value==null)
				return;
			
			if(string.IsNullOrEmpty(e.Value.ToString()))
				return;
			
			// The cast unboxes, so the bound field must hold a double. Area is divided by 1000
			// twice: a stored 2,500,000 shows as 2.50 with two decimals in the current culture's
			// format.
			if(this.dgvOpenings.Columns[e.ColumnIndex].Name.Equals(this.geoData.Openings.BruttoAreaColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000/1000).ToString("N2");
			}
			
			// Length and height are divided by 1000 once: a stored 1250 becomes 1.25.
			if(this.dgvOpenings.Columns[e.ColumnIndex].Name.Equals(this.geoData.Openings.LengthColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000).ToString("N2");
			}
			
			if(this.dgvOpenings.Columns[e.ColumnIndex].Name.Equals(this.geoData.Openings.HeightColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000).ToString("N2");
			}
		}
		/// <summary>
		/// Does the same for the areas grid, and in addition turns neighbour ids into room names,
		/// localizes two orientation words and formats inclination.
		/// </summary>
		private void dgvAreas_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e){
			if(!this.startupFinished)
				return;

			if(e.RowIndex<0)
				return;
			
			//Colouring Cells
			var r = this.dgvAreas.Rows[e.RowIndex];
			// Rows here are AreasRow. The same colour order applies: deleted gives red, and a
			// building-part id then overrides it with HighlightColor.
			var row = (r.DataBoundItem as System.Data.DataRowView).Row as GeometryDataSet.AreasRow;
			if(row.GeoPropertiesRow.Deleted){
				e.CellStyle.BackColor = Color.Red;
			}
			
			if(!(row.GeoPropertiesRow.IsBuildingPartIDNull())){
				e.CellStyle.BackColor = HighlightColor;
			}
			
			//Changing the Icon according to the type
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals("Icon")&&this.dgvAreas.Rows[e.RowIndex].DataBoundItem!=null){
				// Each of the five known area types gets its own icon and tooltip from resources.
				// Any other id falls to the default, which sets the unknown icon without a
				// tooltip.
				switch(row.AreaTypesRow.AreaTypeID){
					case (int)Area.Types.InnerWall:
						e.Value = global::NorriRio.Properties.Resources.innerWall_small;
						this.dgvAreas.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_InnerWall;
						break;
					case (int)Area.Types.OuterWall:
						e.Value = global::NorriRio.Properties.Resources.outerWall_small;
						this.dgvAreas.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_OuterWall;
						break;
					case (int)Area.Types.Slab:
						e.Value = global::NorriRio.Properties.Resources.slab_small;
						this.dgvAreas.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_Slab;
						break;
					case (int)Area.Types.Roofplane:
						e.Value = global::NorriRio.Properties.Resources.roof_small;
						this.dgvAreas.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_Roofplane;
						break;
					case (int)Area.Types.Floor:
						e.Value = global::NorriRio.Properties.Resources.floor_small;
						this.dgvAreas.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = global::NorriRio.Properties.Resources.Header_Floor;
						break;
					default:
						e.Value = global::NorriRio.Properties.Resources.unknown_small;
						break;
				}
			}
			
			if(e.Value==null)
				return;
			
			if(string.IsNullOrEmpty(e.Value.ToString()))
				return;
			
			//Special Cells
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals(this.geoData.Areas.NeighborRoomIDColumn.ColumnName)){
				// The cast unboxes to int, so the bound id must be an int. -1 is shown as the
				// neighbour-to-outside text.
				if((int)e.Value==-1){
					e.Value = global::NorriRio.Properties.Resources.Str_NeighbourToOuter;
				} else {
					// Any exception while following the relation to the neighbour room, such as a
					// missing related row, is caught and shown as the unknown text.
					try{
						e.Value = row.RoomBooksRowByNeighborRoomBooks_Areas.Name;
					}catch{
						e.Value = global::NorriRio.Properties.Resources.String_Unknown;
					}
				}
			}
			
			// Only the stored words "Slab" and "Floor" are replaced with localized headers; every
			// other orientation string is shown unchanged.
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals(this.geoData.Areas.OrientationStringColumn.ColumnName)){
				if(e.Value.Equals("Slab"))
					e.Value = global::NorriRio.Properties.Resources.Header_Slab;
					
				if(e.Value.Equals("Floor"))
					e.Value = global::NorriRio.Properties.Resources.Header_Floor;
			}
			
			// Same area scaling as for openings: the value is divided by 1000 twice before
			// two-decimal formatting.
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals(this.geoData.Areas.BruttoAreaColumn.ColumnName)){
				e.Value =((double)(e.Value)/1000/1000).ToString("N2");
			}
			
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals(this.geoData.Areas.LengthColumn.ColumnName)){
				e.Value =((double)(e.Value)/1000).ToString("N2");
			}
			
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals(this.geoData.Areas.HeightColumn.ColumnName)){
				e.Value =((double)(e.Value)/1000).ToString("N2");
			}
			
			// Inclination is only formatted to two decimals, not scaled; 12.345 shows as 12.35.
			if(this.dgvAreas.Columns[e.ColumnIndex].Name.Equals(this.geoData.Areas.InclinationColumn.ColumnName)){
				e.Value =((double)(e.Value)).ToString("N2");
			}
		}
		
		/// <summary>
		/// Formats the rooms grid. It has no icon or row colouring, only numeric scaling, so the
		/// null and empty checks can come first.
		/// </summary>
		private void dgvRooms_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e){
			if(!this.startupFinished)
				return;
			
			if(e.RowIndex<0)
				return;
			
			if(e.Value==null)
				return;
			
			if(string.IsNullOrEmpty(e.Value.ToString()))
				return;
			
			// Height, length and width are divided by 1000 once, for example 3000 becomes 3.00.
			if(this.dgvRooms.Columns[e.ColumnIndex].Name.Equals(this.geoData.RoomBooks.HeightColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000).ToString("N2");
			}
			
			if(this.dgvRooms.Columns[e.ColumnIndex].Name.Equals(this.geoData.RoomBooks.LengthColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000).ToString("N2");
			}
			
			if(this.dgvRooms.Columns[e.ColumnIndex].Name.Equals(this.geoData.RoomBooks.WidthColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000).ToString("N2");
			}
			
			// Area is divided by 1000 twice, so 12,000,000 becomes 12.00.
			if(this.dgvRooms.Columns[e.ColumnIndex].Name.Equals(this.geoData.RoomBooks.BruttoAreaColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000/1000).ToString("N2");
			}
			
			// Volume is divided by 1000 three times: 30,000,000,000 becomes 30.00.
			if(this.dgvRooms.Columns[e.ColumnIndex].Name.Equals(this.geoData.RoomBooks.BruttoVolumeColumn.ColumnName)){
				e.Value = ((double)(e.Value)/1000/1000/1000).ToString("N2");
			}
		}
		
	}
}
