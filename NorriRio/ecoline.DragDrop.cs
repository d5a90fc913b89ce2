/*
 * Handles drag and drop onto the project's grids. A drag from outside places a string payload that
 * is turned into a type and a name, while a drag started in the rooms grid carries a RoomBooksRow.
 * dgv_DragEnter stores the parsed type in dragdropType. dgv_DragOver and the per-grid DragDrop
 * handlers all read that field, so DragEnter must run first for each new drag. Each drop handler
 * resolves the target rows: either the whole multi-row selection or the row under the cursor. It
 * then either calls ApplyMapping or, with the add key held over walls, creates new openings.
 * GetMappingRows gathers the data rows that a mapping on a given table, set or mapping entry
 * reaches.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ComponentFactory.Krypton.Docking;
using ComponentFactory.Krypton.Toolkit;
using ComponentFactory.Krypton.Workspace;
using ADEWrapper;
using System.Drawing.Drawing2D;
using GeometryDB;

namespace NorriRio
{
  /// <summary>
  /// Our primary component... the main form of the application.
  /// </summary>
  public partial class ecoline : KryptonForm
  {
    /// <summary>
    /// Runs repeatedly while a drag moves over any grid. It decides the allowed effect and
    /// recolours rows: the row under the cursor turns HighlightColor or ForbiddenColor, and every
    /// other row goes back to the palette's selected or background colour.
    /// </summary>
    private void dgv_DragOver(object sender, DragEventArgs e)
    {
      KryptonDataGridView dgv = sender as KryptonDataGridView;
      // Starts from None, so any path that sets no other effect refuses the drop.
      e.Effect = DragDropEffects.None;
      // fetch client-area horizontal and vertical coordinate of the mouse
      Point pt = dgv.PointToClient(new Point(e.X, e.Y));

      // The row index under the current mouse position
      int iMouseOver = dgv.HitTest(pt.X, pt.Y).RowIndex;

      // These four grids hold typed elements, so the hovered row's type must fit the dragged type.
      // The other grids (zones, rooms, floors) accept any drop.
      if (dgv == dgvAreas || dgv == dgvOpenings || dgv == dgvSets || dgv == dgvMappings)
      {
        // The openings grid only takes opening or door payloads, whatever the row under the
        // cursor.
        if ((dgv == dgvOpenings) &&
          (dragdropType != PrimitiveType.OPENING && dragdropType != PrimitiveType.DOOR))
        {
          e.Effect = DragDropEffects.None;
          return;
        }
        // With several rows selected, the drop applies to the whole selection, so no per-row type
        // check is made and Copy is allowed at once.
        if (dgv.SelectedRows.Count > 1)
        {
          e.Effect = DragDropEffects.Copy;
          return;
        }
        // The add modifier over the openings grid means new openings will be created on walls. No
        // hovered row is needed for that.
        if (((e.KeyState & _addKey) == _addKey) && dgv == dgvOpenings)
        {
          if (dragdropType == PrimitiveType.OPENING || dragdropType == PrimitiveType.DOOR)
          {
            e.Effect = DragDropEffects.Copy;
            return;
          }
        }
        // Walks every row, not just the hovered one, so that colours left by earlier DragOver
        // calls are reset as the cursor moves.
        foreach (DataGridViewRow row in dgv.Rows)
        {
          if (row.Index == iMouseOver)
          {
            // Gucken, ob die Zelle mit dem Array-Uniqueid zum Typ passt
            int iRowType = -1;
            // Each grid stores its element type differently: as an area type, the opening's area
            // type, the set's SetType, or a "Type" column parsed from text in the mappings table.
            if (dgv == dgvAreas)
            {
              GeometryDataSet.AreasRow areaRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.AreasRow;
              iRowType = areaRow.AreaTypesRow.AreaTypeID;
            }
            if (dgv == dgvOpenings)
            {
              GeometryDataSet.OpeningsRow openRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.OpeningsRow;
              iRowType = openRow.AreaTypesRow.AreaTypeID;
            }
            if (dgv == dgvSets)
            {
              GeometryDataSet.SetsRow setRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.SetsRow;
              iRowType = setRow.SetType;
            }
            if (dgv == dgvMappings)
            {
              DataRow mapRow = (row.DataBoundItem as DataRowView).Row;
              // The mappings table keeps Type as a value that is read back through its string
              // form. A non-numeric value would throw here.
              iRowType = int.Parse(mapRow["Type"].ToString());
            }
            // Accepts the drop when the numeric row type equals the dragged type, or in one of the
            // listed cross cases. Examples are an opening or door onto an outer wall (in the
            // areas, sets or mappings grids), an opening onto a roof plane, or a wall onto a
            // floor. A row of type InnerWall is accepted for any dragged type.
            if (iRowType == (int)dragdropType || (((dgv == dgvAreas) || (dgv == dgvSets) || (dgv == dgvMappings)) && ((dragdropType == PrimitiveType.OPENING || dragdropType == PrimitiveType.DOOR) && iRowType == (int)Area.Types.OuterWall)) ||
              (iRowType == (int)Area.Types.InnerWall) || ((iRowType == (int)Area.Types.Roofplane) && (dragdropType == PrimitiveType.OPENING)) ||
              ((iRowType == (int)Area.Types.Slab) && (dragdropType == PrimitiveType.APERTURE)) ||
              ((iRowType == (int)Area.Types.Floor) && (dragdropType == PrimitiveType.WALL)) ||
              ((dragdropType == PrimitiveType.ATTIC && iRowType == (int)Area.Types.OuterWall)) || ((dragdropType == PrimitiveType.FLOOR) && iRowType == (int)Area.Types.InnerWall))
            {
              e.Effect = DragDropEffects.Copy;
              row.DefaultCellStyle.BackColor = HighlightColor;
            }
            else
            {
              e.Effect = DragDropEffects.None;
              row.DefaultCellStyle.BackColor = ForbiddenColor;
            }
          }
          else
            if (row.Selected)
            {
              // Non-hovered rows get the palette colours, so a selected row still looks selected
              // after a highlight has moved away.
              row.DefaultCellStyle.BackColor = kpEcoline.GridStyles.GridCommon.StateSelected.DataCell.Back.Color1;
            }
            else
            {
              row.DefaultCellStyle.BackColor = kpEcoline.GridStyles.GridCommon.StateCommon.Background.Color1;
            }
        }
      }
      else
      {
        // Zones, rooms and floors accept every payload on any row. Only the effect differs with
        // the payload kind.
        DragDropEffects effectAction = DragDropEffects.Copy;
        // A RoomBooksRow payload comes from dgvRooms_MouseMove and moves a room between zones. Any
        // other payload is copied as a mapping.
        if (e.Data.GetData(typeof(GeometryDataSet.RoomBooksRow)) != null)
        {
          // Wir kommen aus einer Room-Tablle, Operation ist 'Move' (Räume hin und her verschieben)
          effectAction = DragDropEffects.Move;
        }
        if (dgv.SelectedRows.Count > 1)
        {
          e.Effect = DragDropEffects.Copy;
          return;
        }

        foreach (DataGridViewRow row in dgv.Rows)
        {
          if (row.Index == iMouseOver)
          {
            e.Effect = effectAction;
            row.DefaultCellStyle.BackColor = HighlightColor;
          }
          else
            if (row.Selected)
            {
              row.DefaultCellStyle.BackColor = kpEcoline.GridStyles.GridCommon.StateSelected.DataCell.Back.Color1;
            }
            else
            {
              row.DefaultCellStyle.BackColor = kpEcoline.GridStyles.GridCommon.StateCommon.Background.Color1;
            }
        }
      }
    }

    /// <summary>
    /// Parses the external drag string once per drag. The parsed type is stored in dragdropType,
    /// which DragOver and the drop handlers read later.
    /// </summary>
    private void dgv_DragEnter(object sender, DragEventArgs e)
    {
      KryptonDataGridView dgv = sender as KryptonDataGridView;

      // A payload that is not a string, or that fails to parse, is swallowed here. dragdropType
      // then keeps whatever value the previous drag left in it.
      try
      {
        dragdropType = _globals.GetDragDropTypeFromXML(e.Data.GetData(typeof(string)).ToString());
        string name = _globals.GetNameFromQuavolioDragEventString(e.Data.GetData(typeof(string)).ToString());
        _globals.SendDebugMsg("DragDrop entered " + dgv.Name + " Type: " + dragdropType.ToString() + " Name: " + name);
        // Shows the dragged element's name beside the pointer, drawn by CreateDragCursor.
        System.Windows.Forms.Cursor.Current = CreateDragCursor(name);
      }
      catch { }

      // Copy is set even when parsing failed. DragOver then refines the effect for each row.
      e.Effect = DragDropEffects.Copy;
    }

    private void dgv_DragLeave(object sender, EventArgs e)
    {
    }

    /// <summary>
    /// Drop on the areas grid applies the dragged mapping to the target area or areas. With the add
    /// key held and a door or opening dragged, it instead collects walls for AddNewOpenings.
    /// </summary>
    private void dgvAreas_DragDrop(object sender, DragEventArgs e)
    {
      string param = "";
      try
      {
        param = e.Data.GetData(typeof(string)).ToString();
      }
      catch
      {
        _globals.SendOptionalTraceMsg("DragDrop Info was no String: " + e.Data.ToString());
        return;
      }
      // addOpenings needs both the modifier bit held in _addKey and an opening or door type. Any
      // other type with the key held still counts as a plain mapping drop.
      bool addOpenings = (e.KeyState & _addKey) == _addKey &&
        (dragdropType == PrimitiveType.DOOR || dragdropType == PrimitiveType.OPENING);

      List<DataRow> addRows = new List<DataRow>();
      if (dgvAreas.SelectedRows.Count > 1)
      {
        // In a multi-row drop with addOpenings, only outer walls, inner walls and roof planes go
        // to addRows. The remaining selected rows still get the mapping applied.
        foreach (DataGridViewRow row in dgvAreas.SelectedRows)
        {
          GeometryDataSet.AreasRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.AreasRow;
          if (addOpenings)
          {
            if (dgvRow.AreaTypeID == (int)Area.Types.OuterWall || dgvRow.AreaTypeID == (int)Area.Types.InnerWall || dgvRow.AreaTypeID == (int)Area.Types.Roofplane)
            {
              addRows.Add(dgvRow);
              continue;
            }
          }

          ApplyMapping(geoData.Areas.UniqueIDColumn,
            dgvRow.UniqueID,
            -1, (int)dragdropType, param, true);
        }
      }
      else
      {
        // The single-row case uses the row under the cursor, not the selection. A drop outside any
        // row (null target) does nothing.
        GeometryDataSet.AreasRow target = GetDropTargetRow(dgvAreas, e) as GeometryDataSet.AreasRow;
        if (target == null)
          return;
        if (addOpenings)
        {
          addRows.Add(target);
        }
        else
        {
          ApplyMapping(geoData.Areas.UniqueIDColumn,
            target.UniqueID,
            -1, (int)dragdropType, param, true);
        }
      }
      // With the ADD_WALLS feature off, rows collected for new openings are neither mapped nor
      // given openings.
      if (addOpenings && _globals.IsFeatureEnabled(ecolineFeatures.ADD_WALLS))
      {
        AddNewOpenings(param, addRows);
      }
    }

    /// <summary>
    /// Drop on the openings grid maps the dragged element onto openings, matched by CadID. With the
    /// add key held and an opening or door dragged, it creates new openings instead.
    /// </summary>
    private void dgvOpenings_DragDrop(object sender, DragEventArgs e)
    {
      string param = "";
      try
      {
        param = e.Data.GetData(typeof(string)).ToString();
      }
      catch
      {
        _globals.SendOptionalTraceMsg("DragDrop Info was no String: " + e.Data.ToString());
        return;
      }

      if (((e.KeyState & _addKey) == _addKey))
      {
        if (dragdropType == PrimitiveType.OPENING || dragdropType == PrimitiveType.DOOR)
        {
          if (!_globals.IsFeatureEnabled(ecolineFeatures.ADD_WALLS))
            return;

          List<DataRow> addRows = new List<DataRow>();
          // The walls for new openings come from the selection in the areas grid, not from this
          // grid. With no suitable wall selected there, the drop does nothing.
          foreach (DataGridViewRow row in dgvAreas.SelectedRows)
          {
            GeometryDataSet.AreasRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.AreasRow;
            if (dgvRow.AreaTypeID == (int)Area.Types.OuterWall || dgvRow.AreaTypeID == (int)Area.Types.InnerWall || dgvRow.AreaTypeID == (int)Area.Types.Roofplane)
              addRows.Add(dgvRow);
          }
          if (addRows.Count <= 0)
            return;
          AddNewOpenings(param, addRows);
          return;
        }
      }

      // A multi-row selection maps every selected opening. Otherwise only the opening under the
      // cursor is mapped.
      if (dgvOpenings.SelectedRows.Count > 1)
      {
        foreach (DataGridViewRow row in dgvOpenings.SelectedRows)
        {
          GeometryDataSet.OpeningsRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.OpeningsRow;
          ApplyMapping(geoData.Openings.CadIDColumn,
            dgvRow.CadID,
            -1, (int)dragdropType, param, true);
        }
      }
      else
      {
        GeometryDataSet.OpeningsRow target = GetDropTargetRow(dgvOpenings, e) as GeometryDataSet.OpeningsRow;
        if (target == null)
          return;
        ApplyMapping(geoData.Openings.CadIDColumn,
          target.CadID,
          -1, (int)dragdropType, param, true);
      }
    }

    /// <summary>
    /// Drop on the rooms grid maps by room CadID. The addOpenings flag is passed to ApplyMapping as
    /// an extra argument rather than handled here.
    /// </summary>
    private void dgvRooms_DragDrop(object sender, DragEventArgs e)
    {
      string param = "";
      try
      {
        param = e.Data.GetData(typeof(string)).ToString();
      }
      catch
      {
        _globals.SendOptionalTraceMsg("DragDrop Info was no String: " + e.Data.ToString());
        return;
      }
      bool addOpenings = (e.KeyState & _addKey) == _addKey &&
        (dragdropType == PrimitiveType.DOOR || dragdropType == PrimitiveType.OPENING);

      if (dgvRooms.SelectedRows.Count > 1)
      {
        foreach (DataGridViewRow row in dgvRooms.SelectedRows)
        {
          GeometryDataSet.RoomBooksRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.RoomBooksRow;
          ApplyMapping(geoData.RoomBooks.CadIDColumn,
            dgvRow.CadID,
            -1, (int)dragdropType, param, true, addOpenings);
        }
      }
      else
      {
        GeometryDataSet.RoomBooksRow target = GetDropTargetRow(dgvRooms, e) as GeometryDataSet.RoomBooksRow;
        if (target == null)
          return;
        ApplyMapping(geoData.RoomBooks.CadIDColumn,
          target.CadID,
          -1, (int)dragdropType, param, true, addOpenings);
      }
    }

    /// <summary>
    /// Drop on the zones grid does one of two things, depending on the payload.
    /// </summary>
    private void dgvZones_DragDrop(object sender, DragEventArgs e)
    {
      // A RoomBooksRow payload reassigns that room to the zone under the cursor by copying its
      // ZoneID. Failures are ignored, and the method returns without applying any mapping.
      if (e.Data.GetData(typeof(GeometryDataSet.RoomBooksRow)) != null)
      {
        try
        {
          GeometryDataSet.RoomBooksRow roomRow = (e.Data.GetData(typeof(GeometryDataSet.RoomBooksRow))) as GeometryDataSet.RoomBooksRow;
          if (roomRow == null)
            return;
          GeometryDataSet.ZonesRow target;
          target = GetDropTargetRow(dgvZones, e) as GeometryDataSet.ZonesRow;
          if (target != null)
            roomRow.ZoneID = target.ZoneID;
        }
        catch { }
        return;
      }

      bool addOpenings = (e.KeyState & _addKey) == _addKey &&
  (dragdropType == PrimitiveType.DOOR || dragdropType == PrimitiveType.OPENING);

      // For mapping drops a missing string payload ends the drop quietly. The other handlers call
      // ToString inside a try block instead.
      object paramData = e.Data.GetData(typeof(string));
      if (paramData == null)
        return;
      string param = paramData.ToString();

      if (dgvZones.SelectedRows.Count > 1)
      {
        foreach (DataGridViewRow row in dgvZones.SelectedRows)
        {
          GeometryDataSet.ZonesRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.ZonesRow;
          // Zones are matched by Name, and -1 fills the type slot.
          ApplyMapping(geoData.Zones.NameColumn,
            dgvRow.Name,
            -1, (int)dragdropType, param, true, addOpenings);
        }
      }
      else
      {
        GeometryDataSet.ZonesRow target = GetDropTargetRow(dgvZones, e) as GeometryDataSet.ZonesRow;
        if (target == null)
          return;
        ApplyMapping(geoData.Zones.NameColumn,
          target.Name,
          -1, (int)dragdropType, param, true, addOpenings);
      }
    }

    /// <summary>
    /// Drop on the floors grid maps by floor Index. BuildingID takes the slot that other grids fill
    /// with -1, so the same index in another building is not matched. GetMappingRows' floor branch
    /// likewise compares its mapType argument with RoomBooksRow.BuildingID.
    /// </summary>
    private void dgvFloors_DragDrop(object sender, DragEventArgs e)
    {
      string param = "";
      try
      {
        param = e.Data.GetData(typeof(string)).ToString();
      }
      catch
      {
        _globals.SendOptionalTraceMsg("DragDrop Info was no String: " + e.Data.ToString());
        return;
      }
      bool addOpenings = (e.KeyState & _addKey) == _addKey &&
        (dragdropType == PrimitiveType.DOOR || dragdropType == PrimitiveType.OPENING);

      if (dgvFloors.SelectedRows.Count > 1)
      {
        foreach (DataGridViewRow row in dgvFloors.SelectedRows)
        {
          GeometryDataSet.FloorsRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.FloorsRow;
          ApplyMapping(geoData.Floors.IndexColumn,
            dgvRow.Index, dgvRow.BuildingID,
            (int)dragdropType, param, true, addOpenings);
        }
      }
      else
      {
        GeometryDataSet.FloorsRow target = GetDropTargetRow(dgvFloors, e) as GeometryDataSet.FloorsRow;
        if (target == null)
          return;
        ApplyMapping(geoData.Floors.IndexColumn,
          target.Index, target.BuildingID,
          (int)dragdropType, param, true, addOpenings);
      }
    }

    /// <summary>
    /// Drop on the sets grid maps by set Name together with SetType, since a name alone can occur
    /// once per type.
    /// </summary>
    private void dgvSets_DragDrop(object sender, DragEventArgs e)
    {
      // rowUpdateActive stays true for the whole drop and is cleared on every return path. Any new
      // early exit must clear it too.
      rowUpdateActive = true;
      string param = "";
      try
      {
        param = e.Data.GetData(typeof(string)).ToString();
      }
      catch
      {
        _globals.SendOptionalTraceMsg("DragDrop Info was no String: " + e.Data.ToString());
        rowUpdateActive = false;
        return;
      }
      bool addOpenings = (e.KeyState & _addKey) == _addKey &&
        (dragdropType == PrimitiveType.DOOR || dragdropType == PrimitiveType.OPENING);

      if (dgvSets.SelectedRows.Count > 1)
      {
        foreach (DataGridViewRow row in dgvSets.SelectedRows)
        {
          GeometryDataSet.SetsRow dgvRow = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.SetsRow;
          ApplyMapping(geoData.Sets.NameColumn,
            dgvRow.Name, dgvRow.SetType,
            (int)dragdropType, param, true, addOpenings);
        }
      }
      else
      {
        // The target row is kept in the dragdropRow field rather than a local, so it stays
        // available after the handler returns.
        dragdropRow = GetDropTargetRow(dgvSets, e) as GeometryDataSet.SetsRow;
        if (dragdropRow == null)
        {
          rowUpdateActive = false;
          return;
        }
        GeometryDataSet.SetsRow set = (GeometryDataSet.SetsRow)dragdropRow;
        ApplyMapping(geoData.Sets.NameColumn,
          set.Name, set.SetType,
          (int)dragdropType, param, true, addOpenings);
      }
      rowUpdateActive = false;
    }

    /// <summary>
    /// Drop on the mappings grid matches entries in ActualMappingsTable by Name and the parsed
    /// Type. No addOpenings flag and no trailing flags are passed, unlike the geometry grids.
    /// </summary>
    private void dgvMappings_DragDrop(object sender, DragEventArgs e)
    {
      rowUpdateActive = true;
      string param = "";
      try
      {
        param = e.Data.GetData(typeof(string)).ToString();
      }
      catch
      {
        _globals.SendOptionalTraceMsg("DragDrop Info was no String: " + e.Data.ToString());
        rowUpdateActive = false;
        return;
      }

      if (dgvMappings.SelectedRows.Count > 1)
      {
        foreach (DataGridViewRow row in dgvMappings.SelectedRows)
        {
          DataRow dgvRow = (row.DataBoundItem as DataRowView).Row;
          ApplyMapping(ActualMappingsTable.Columns["Name"],
            dgvRow["Name"], int.Parse(dgvRow["Type"].ToString()),
            (int)dragdropType, param);
        }
      }
      else
      {
        dragdropRow = GetDropTargetRow(dgvMappings, e);
        if (dragdropRow == null)
        {
          rowUpdateActive = false;
          return;
        }
        ApplyMapping(ActualMappingsTable.Columns["Name"],
          dragdropRow["Name"], int.Parse(dragdropRow["Type"].ToString()),
          (int)dragdropType, param);
      }
      rowUpdateActive = false;
    }

    /// <summary>
    /// Starts a room drag when the left button is held over the rooms grid. The payload is the
    /// RoomBooksRow itself, which dgv_DragOver treats as a Move and dgvZones_DragDrop uses to
    /// change the room's zone.
    /// </summary>
    private void dgvRooms_MouseMove(object sender, MouseEventArgs e)
    {
      // A SizeWE cursor means a column is being resized, so no drag is started.
      if (dgvRooms.Cursor == Cursors.SizeWE)
        return;

      // With no current row, the cast throws. The exception is only logged.
      try
      {
        if (e.Button == MouseButtons.Left)
        {
          // The mouse is moved with the left button down
          GeometryDataSet.RoomBooksRow roomRow = (dgvRooms.CurrentRow.DataBoundItem as DataRowView).Row as GeometryDataSet.RoomBooksRow;
          dgvRooms.DoDragDrop(roomRow, DragDropEffects.Move);
        }
      }
      catch (Exception ex)
      {
        _globals.SendDebugMsg(ex.Message);
      }
    }

    /// <summary>
    /// Maps the drop's screen coordinates to the grid and returns the bound DataRow under them.
    /// HitTest gives -1 over headers or empty space, and the method then returns null, which every
    /// caller treats as "no target".
    /// </summary>
    private DataRow GetDropTargetRow(DataGridView dgv, DragEventArgs e)
    {
      DataRow result = null;
      Point point = dgv.PointToClient(new Point(e.X, e.Y));
      int index = dgv.HitTest(point.X, point.Y).RowIndex;
      if (index > -1)
      {
        result = (dgv.Rows[index].DataBoundItem as DataRowView).Row;
      }
      return result;
    }

    /// <summary>
    /// Builds a cursor showing text: a 100×25 bitmap with the text drawn in the form's font, black,
    /// from the top-left corner. Text wider than the bitmap is cut off.
    /// </summary>
    private Cursor CreateDragCursor(string text)
    {
      // Bitmap erzeugen und Text in das Bitmap schreiben.
      int width = 100, height = 25;
      Bitmap pic = new Bitmap(width, height);
      Graphics gr = Graphics.FromImage(pic);

      gr.DrawString(text, Font,
        Brushes.Black, 0, 0);

      // Create a handle to the new Cursor.
      IntPtr iPtr = pic.GetHicon();
      // and return it to the caller.
      return new Cursor(iPtr);
    }

    /// <summary>
    /// Creates new openings in walls through AddOpeningDlg. Each one is then registered as a set,
    /// gets a 2D preview image and has its mapping updated. GeoProperties rows no longer used by
    /// any area, opening or room are pruned, and the 3D view is redrawn.
    /// </summary>
    private void AddNewOpenings(string param, List<DataRow> addRows)
    {
      // Only AreasRow entries are kept. If none remain, nothing is shown.
      List<GeometryDataSet.AreasRow> walls = new List<GeometryDataSet.AreasRow>();
      foreach (DataRow areaRow in addRows)
      {
        if (areaRow is GeometryDataSet.AreasRow)
          walls.Add(areaRow as GeometryDataSet.AreasRow);
      }
      if (walls.Count <= 0)
        return;

      // Ensure that the first area is a slab or wall
      for (int i = 1; walls[0].AreaTypeID != (int)Area.Types.OuterWall && i < walls.Count; i++)
      {
        GeometryDataSet.AreasRow tempRow = walls[0];
        walls[0] = walls[i];
        walls[i] = tempRow;
      }

      AddOpeningDlg addDlg = new AddOpeningDlg(_globals, walls, geoData, param);
      List<GeometryDataSet.OpeningsRow> newOpenings = addDlg.ExecuteDialog();
      // A null result from the dialog ends the method without changes.
      if (newOpenings == null)
        return;

      this.Cursor = Cursors.WaitCursor;

      foreach (GeometryDataSet.OpeningsRow opening in newOpenings)
      {
        // Each new opening takes the dragged type and the dragged energy parameter before it is
        // added.
        opening.AreaTypeID = (int)dragdropType;
        AddEnergyParam(opening, param, false);

        // AddSet receives the opening's name and type and returns the set ID stored on the
        // opening.
        opening.SetID = geoData.AddSet(opening.Name, opening.AreaTypeID);

        geoData.Openings.AddOpeningsRow(opening);
        Clipper.ClipperPolygon polygon = new Clipper.ClipperPolygon(opening.GeoPropertiesRow.Polygon);
        // The preview is drawn from the opening's polygon at _prevWidth × _prevHeight and stored
        // as base64 text in Image2D.
        opening.GeoPropertiesRow.Image2D = BitmapToBase64(
          _globals.Get2DGraphicsBitmap(_prevWidth, _prevHeight, polygon.ToGraphicsPath(), null, null));

        // The name is replaced by the building part's name after the set has been created with the
        // earlier name.
        opening.Name = opening.GeoPropertiesRow.BuildingPartsRow.Name;
        UpdateSingleActualMapping(opening);
      }

      // Runs backwards so removing a row does not shift rows that have not been checked yet. A
      // GeoProperties row is removed only when its area, opening and room children add up to zero.
      for (int i = geoData.GeoProperties.Count - 1; i >= 0; i--)
      {
        GeometryDataSet.GeoPropertiesRow pRow = geoData.GeoProperties[i];
        GeometryDataSet.AreasRow[] areas = pRow.GetAreasRows();
        GeometryDataSet.OpeningsRow[] openings = pRow.GetOpeningsRows();
        GeometryDataSet.RoomBooksRow[] rooms = pRow.GetRoomBooksRows();
        int count = areas.Length + openings.Length + rooms.Length;
        if (count == 0)
        {
          geoData.GeoProperties.RemoveGeoPropertiesRow(pRow);
        }
      }
      // Rebuild3D is set before Draw3D(true), so the new openings show in the 3D view.
      Rebuild3D = true;
      Draw3D(true);
      this.Cursor = Cursors.Default;
    }

    /// <summary>
    /// Collects the data rows a mapping on mapColumn's table would change. mapValue identifies the
    /// source row, mapType qualifies it (set type, mapping type or building ID), and targetType is
    /// the dragged type. Each branch tests the column's table, and a column belongs to one table,
    /// so at most one branch adds rows. An unknown table gives an empty list.
    /// </summary>
    private List<DataRow> GetMappingRows(DataColumn mapColumn, object mapValue, int mapType, int targetType)
    {
      List<DataRow> changeRows = new List<DataRow>();

      // Wenn wir ein Set haben, holen wir uns erst einmal das Set
      if (mapColumn.Table == geoData.Sets)
      {
        GeometryDataSet.SetsRow foundSetRow = null;
        foreach (GeometryDataSet.SetsRow setRow in geoData.Sets)
        {
          // Only the first set matching both the value and mapType is used.
          if ((setRow[mapColumn].Equals(mapValue)) && (setRow.SetType == mapType))
          {
            foundSetRow = setRow;
            break;
          }
        }
        if (foundSetRow != null)
        {
          // For opening or door targets, when the set itself holds that type its own openings are
          // returned. Otherwise the result is the openings of that type lying in the set's areas.
          if (targetType == (int)PrimitiveType.OPENING || targetType == (int)PrimitiveType.DOOR)
          {
            if (mapType == targetType)
            {
              foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
              {
                if ((openRow.SetID == foundSetRow.SetID) && (openRow.AreaTypeID == foundSetRow.SetType))
                {
                  changeRows.Add(openRow);
                }
              }
            }
            else
            {
              foreach (GeometryDataSet.AreasRow areaRow in geoData.Areas)
              {
                if ((areaRow.SetID == foundSetRow.SetID) && (areaRow.AreaTypeID == foundSetRow.SetType))
                {
                  foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
                  {
                    if (openRow.AreaID == areaRow.AreaID && openRow.AreaTypeID == targetType)
                    {
                      changeRows.Add(openRow);
                    }
                  }
                }
              }
            }
          }
          else
          {
            // For other targets every area of the set is returned.
            foreach (GeometryDataSet.AreasRow areaRow in geoData.Areas)
            {
              if ((areaRow.SetID == foundSetRow.SetID) && (areaRow.AreaTypeID == foundSetRow.SetType))
              {
                changeRows.Add(areaRow);
              }
            }
          }
        }
      }

      // Wenn wir ein Mapping haben, holen wir uns erst einmal das Mapping
      if (mapColumn.Table == ActualMappingsTable)
      {
        DataRow foundMapRow = null;
        foreach (DataRow mapRow in ActualMappingsTable.Rows)
        {
          if ((mapRow[mapColumn].Equals(mapValue)) &&
              (int.Parse(mapRow["Type"].ToString()) == mapType))
          {
            foundMapRow = mapRow;
            break;
          }
        }

        if (foundMapRow != null)
        {
          string name = foundMapRow["Name"].ToString();
          int type = int.Parse(foundMapRow["Type"].ToString());
          // The "no mapping" entry stands for rows whose EnergyParam1 is empty, so its display
          // text is replaced by "" before matching.
          if (name == global::NorriRio.Properties.Resources.Str_NoMapping)
            name = "";

          // Same structure as the set branch, but rows are matched by EnergyParam1 and type
          // instead of set membership.
          if (targetType == (int)PrimitiveType.OPENING || targetType == (int)PrimitiveType.DOOR)
          {
            if (mapType == targetType)
            {
              foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
              {
                if ((openRow.EnergyParam1 == name) &&
                  (openRow.AreaTypeID == type))
                {
                  changeRows.Add(openRow);
                }
              }
            }
            else
            {
              foreach (GeometryDataSet.AreasRow areaRow in geoData.Areas)
              {
                if ((areaRow.EnergyParam1 == name) &&
                    (areaRow.AreaTypeID == type))
                {
                  foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
                  {
                    if (openRow.AreaID == areaRow.AreaID && openRow.AreaTypeID == targetType)
                    {
                      changeRows.Add(openRow);
                    }
                  }
                }
              }
            }
          }
          else
          {
            foreach (GeometryDataSet.AreasRow areaRow in geoData.Areas)
            {
              if ((areaRow.EnergyParam1 == name) &&
                  (areaRow.AreaTypeID == type))
              {
                changeRows.Add(areaRow);
              }
            }
          }

          // Das Mapping wurde ver√§ndert
          UpdateActualMappingsTable();
        }
      }

      // Wir sind auf einer Zone
      if (mapColumn.Table == geoData.Zones)
      {
        // Zones, floors and room entries are first resolved to their RoomBooks rows, then
        // GetRoomMappingRows picks the affected rows for targetType.
        ArrayList rooms = new ArrayList();
        foreach (GeometryDataSet.RoomBooksRow roomRow in geoData.RoomBooks)
        {
          if (roomRow.ZonesRow[mapColumn].Equals(mapValue))
          {
            rooms.Add(roomRow);
          }
        }
        changeRows.AddRange(GetRoomMappingRows(rooms, targetType));
      }

      // Wir sind auf einem Stockwerk
      if (mapColumn.Table == geoData.Floors)
      {
        ArrayList rooms = new ArrayList();
        foreach (GeometryDataSet.RoomBooksRow roomRow in geoData.RoomBooks)
        {
          // Floor indexes repeat across buildings, so mapType is compared with the room's
          // BuildingID here.
          if (roomRow.FloorsRow[mapColumn].Equals(mapValue) &&
            roomRow.BuildingID == mapType)
          {
            rooms.Add(roomRow);
          }
        }
        changeRows.AddRange(GetRoomMappingRows(rooms, targetType));
      }

      // Wir sind auf einem Raumbuch-Eintrag
      if (mapColumn.Table == geoData.RoomBooks)
      {
        ArrayList rooms = new ArrayList();
        foreach (GeometryDataSet.RoomBooksRow roomRow in geoData.RoomBooks)
        {
          if (roomRow[mapColumn].Equals(mapValue))
          {
            rooms.Add(roomRow);
          }
        }
        changeRows.AddRange(GetRoomMappingRows(rooms, targetType));
      }

      // Wenn wir einen Bereich haben, holen wir uns den Bereich
      if (mapColumn.Table == geoData.Areas)
      {
        // For door or opening targets, the result is the openings of that type whose parent area
        // matches the value.
        if (targetType == (int)PrimitiveType.DOOR || targetType == (int)PrimitiveType.OPENING)
        {
          foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
          {
            if ((openRow.AreaTypeID == targetType) &&
              (openRow.AreasRow[mapColumn].Equals(mapValue)))
            {
              changeRows.Add(openRow);
            }
          }
        }
        else
        {
          foreach (GeometryDataSet.AreasRow areaRow in geoData.Areas)
          {
            if (areaRow[mapColumn].Equals(mapValue))
            {
              // Besides an exact type match, a few listed pairs also count. For example, a WALL
              // area is accepted for an APERTURE target, and FLOOR and ATTIC are accepted for each
              // other.
              if ((areaRow.AreaTypeID == targetType) ||
                (areaRow.AreaTypeID == (int)PrimitiveType.WALL && targetType == (int)PrimitiveType.APERTURE) ||
                (areaRow.AreaTypeID == (int)PrimitiveType.ROOF && targetType == (int)PrimitiveType.WALL) ||
                (areaRow.AreaTypeID == (int)PrimitiveType.ATTIC && targetType == (int)PrimitiveType.FLOOR) ||
                (areaRow.AreaTypeID == (int)PrimitiveType.FLOOR && targetType == (int)PrimitiveType.ATTIC))
              {
                changeRows.Add(areaRow);
              }
            }
          }
        }
      }

      // Wenn wir eine √Ñffnung haben
      if (mapColumn.Table == geoData.Openings)
      {
        // Openings are matched on the column value and on an exact type.
        foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
        {
          if (openRow[mapColumn].Equals(mapValue) &&
            openRow.AreaTypeID == targetType)
          {
            changeRows.Add(openRow);
          }
        }
      }

      return changeRows;
    }
  }
}
