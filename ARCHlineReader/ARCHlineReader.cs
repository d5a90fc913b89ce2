/*
 * Reads an XML export of a CAD project through XPath, builds a CAD-side Project of layers,
 * buildings, floors, rooms, walls and openings, and converts it into a second Project whose
 * buildings hold energy surfaces: wall pieces per room face, slabs, roof planes and the openings
 * placed on them. The constructor connects through ADEWrapper and, when the XML file is missing,
 * asks the CAD application to write it; ReadData then runs ReadProject, ReadRooms, ReadWalls,
 * ReadOpenings and ARCHlineToEnergy in that order, raising a progress event before each step.
 * ReadProject must run first because every later reader looks up buildings by index and layers by
 * name in mARCHlineProject. The conversion shares helpers for angles (CalculateOrientation,
 * FixAngle), for derived sizes and triangles (UpdatePrimProperties, Get3dTriangles) and for
 * identifiers (CreateUniqueID), which must be called after the fields it reads are set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.XPath;
using System.Globalization;
using ADEWrapper;
using NorriRio;
using Geometry;
using Clipper;
using System.IO;
using System.Threading;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Media.Media3D;


namespace ARCHlineReader
{
	/// <summary>
	/// Holds the XPath navigator over the export and two Project models: mARCHlineProject, filled
	/// by the Read methods, and mEnergyProject, built from it by ARCHlineToEnergy at the end of
	/// ReadData.
	/// </summary>
	public class ARCHlineReader
	{
		#region Properties
		/// <summary>
		/// Only set when the constructor finds the XML file; if it returned early these stay null
		/// and ReadProject's try/catch turns the failed select into a false result.
		/// </summary>
		private XPathDocument mDoc;
		private XPathNavigator mNav;
		private NumberFormatInfo mFormat;
		/// <summary>
		/// CAD-side model; its buildings keep the raw walls and openings that the conversion looks
		/// up by CadID and floor.
		/// </summary>
		private Project mARCHlineProject;
		/// <summary>
		/// Null until ReadData has reached ARCHlineToEnergy.
		/// </summary>
		private Project mEnergyProject;
		private NorriRio.Globals mD;
		private SimpleGeometry mGeo;
		private ADEWrapper.ADEWrapper _w;
		private string mALFile = null;
		private string mAppPath = null;
		public event ProgressEventHandler ProgressEvent;
		/// <summary>
		/// Created only at the end of the constructor; ReadData advances its position six times,
		/// once before each reading or converting step.
		/// </summary>
		private ProgressEventArgs mProgressArgs;
		public bool IsConnectedToARCHline { get; private set; }
		/// <summary>
		/// Also serves as an area tolerance in the intersection tests, as the minimum longest-part
		/// length in UpdatePrimProperties and as the threshold in the opening area check.
		/// </summary>
		private double mSignificantDecimals = 0.1; // Grenze, ab der 2 Zahlen als unterschiedlich bewertet werden
		/// <summary>
		/// Overwritten by ReadProject from the ProductName attribute; ReadOpenings uses it to
		/// choose which attribute holds an opening's distance along its wall.
		/// </summary>
		private int mARCHlineVersion = 2010;
		#endregion

		/// <summary>
		/// Builds four circular arcs whose end points chain back to the start, (0,0) to (1500,0) to
		/// (1000,1000) to (0,1000) to (0,0), turns them into a profile and a ClipperPolygon and
		/// parses the polygon's XML again; the results are not kept.
		/// </summary>
		public void ADETest()
		{
			ArrayList lines = new ArrayList();
			ArrayList loopLengths = new ArrayList();

			ADEVirPrim arc = new ADEVirPrim();
			arc.CreateCircArc(new ADEPoint(0.0, 0.0), new ADEPoint(1000.0, -400.0), new ADEPoint(1500.0, 0.0));
			arc.IsPointOnPrim(new ADEPoint(174.7845626, -217.0686882));
			lines.Add(arc);

			arc = new ADEVirPrim();
			arc.CreateCircArc(new ADEPoint(1500.0, 0.0), new ADEPoint(1600.0, 500.0), new ADEPoint(1000.0, 1000.0));
			lines.Add(arc);

			arc = new ADEVirPrim();
			arc.CreateCircArc(new ADEPoint(1000.0, 1000.0), new ADEPoint(500.0, 1300.0), new ADEPoint(0.0, 1000.0));
			lines.Add(arc);

			arc = new ADEVirPrim();
			arc.CreateCircArc(new ADEPoint(0.0, 1000.0), new ADEPoint(300.0, 500.0), new ADEPoint(0.0, 0.0));
			lines.Add(arc);

			// The single entry 4 matches the four arcs added to lines.
			loopLengths.Add(4);

			ADEProfile prof = new ADEProfile(1, 4, loopLengths, lines);
			prof.ToXML(mD.NumberFormat);
			ClipperPolygon poly = new ClipperPolygon(prof);
			string polyString = poly.ToXML();
			new ClipperPolygon(polyString);
		}

		#region Public Functions

		/// <summary>
		/// Leaves IsConnectedToARCHline false and all reading state null when the connection fails,
		/// so callers should check that flag before calling ReadData.
		/// </summary>
		public ARCHlineReader(string AppPath, string fileName, NorriRio.Globals glob)
		{			
			mD = glob;
			mFormat = glob.NumberFormat;

			_w = new ADEWrapper.ADEWrapper();
						
			if (!_w.ADEConnect())
			{
				IsConnectedToARCHline = false;
				return;
			}

			IsConnectedToARCHline = true;

			//Get the Data
			mALFile = fileName;
			mAppPath = AppPath;

			// An existing file at this path is read as it is; only a missing file triggers a new
			// export.
			if (!File.Exists(mALFile))
				this.StartALExport();

			// Checked again because the export may not have produced the file within the wait in
			// StartALExport.
			if (! System.IO.File.Exists(fileName))
			{
				mD.SendTraceMsg("XMLFile not found!");
				return;
			}

			mDoc = new XPathDocument(fileName);
			mNav = mDoc.CreateNavigator();

			#region ARCHline read
			mGeo = new SimpleGeometry(mD);
			// Starts at position 0; the first PerformProgressStep in ReadData moves it to 1.
			mProgressArgs = new ProgressEventArgs(0, 6, "Reading ProjectData");
			#endregion
		}

		/// <summary>
		/// Returns false only when ReadProject fails; otherwise rooms are read before walls and
		/// openings, windows before doors, and all of them before the conversion, which needs every
		/// list filled.
		/// </summary>
		public bool ReadData()
		{
			PerformProgressStep();
			if (!this.ReadProject())
				return false;
			
			mProgressArgs.progressText = "Reading Data";
			PerformProgressStep();
			this.ReadRooms();
			PerformProgressStep();
			this.ReadWalls();
			PerformProgressStep();
			this.ReadOpenings(true);
			PerformProgressStep();
			this.ReadOpenings(false);
			
			mProgressArgs.progressText = "Converting Data";
			PerformProgressStep();
			this.ARCHlineToEnergy();

			_w.ADEDisconnect();
			return true;
		}
		#endregion

		#region Event Handling
		protected virtual void OnProgress(ProgressEventArgs e)
		{
			if (ProgressEvent != null)
				ProgressEvent(this, e);
		}

		/// <summary>
		/// Does nothing when the constructor stopped before creating mProgressArgs, so ReadData's
		/// steps never raise events on a null argument.
		/// </summary>
		protected void PerformProgressStep()
		{
			if (mProgressArgs != null)
			{
				mProgressArgs.pos++;
				OnProgress(mProgressArgs);
			}
		}
		#endregion

		#region ADE-Functions

		/// <summary>
		/// Deletes any old file, sends the export command to the CAD application and blocks the
		/// calling thread until the file appears or the timeout passes; it does not check which of
		/// the two happened.
		/// </summary>
		private void StartALExport()
		{
			if (String.IsNullOrEmpty(mALFile))
			{
				mD.SendTraceMsg("ALExport: no outputfile name given!");
				return;
			}

			if (File.Exists(mALFile))
				File.Delete(mALFile);

			// Start Export of Layer, Door, Window, Single-, Slab, Roof  and Roombook to XML-File

			string sCmd = @"systemdialog xml LAYER DOOR WINDOW SINGLE SLAB ROOF ROOMBOOK ; " + "\"" + mALFile + "\"";

			// Watches only for the one file name in the target folder, so WaitForChanged reacts to
			// the export file and not to other files there.
			FileSystemWatcher watcher = new FileSystemWatcher();
			watcher.Path = Path.GetDirectoryName(mALFile);
			watcher.Filter = Path.GetFileName(mALFile);

			mD.SendOptionalTraceMsg("Waiting 1000ms for appearance of XML File: " + mALFile);
			_w.SendCommandString(sCmd);

			// A fixed first wait covers exports that finish quickly; only when the file is still
			// absent does the code wait on the watcher.
			Thread.Sleep(1000);
			if (!File.Exists(mALFile))
			{
				mD.SendOptionalTraceMsg("File not here, waiting for it with timeout: " + mD.AppSettings.ALReader_ARCHlineXMLTimeOut.ToString());
				// The setting is in seconds and WaitForChanged takes milliseconds, so a setting of
				// 30 waits at most 30000 ms.
				watcher.WaitForChanged(WatcherChangeTypes.Created, mD.AppSettings.ALReader_ARCHlineXMLTimeOut*1000);
				mD.SendOptionalTraceMsg("File changed, starting read");
			}
			
			// A second fixed wait delays reading after the file has appeared.
			Thread.Sleep(1000);
		}
		#endregion

		#region ARCHlineReader
		public Project ARCHlineProject
		{
			get
			{
				return mARCHlineProject;
			}
		}

		public Project EnergyProject
		{
			get
			{
				return mEnergyProject;
			}
		}

		/// <summary>
		/// Reads project properties, layers, buildings and floors, then marks which buildings to
		/// import; returns false only if the first select fails, for example when mNav is null.
		/// </summary>
		public bool ReadProject()
		{
			XPathNavigator prjNode;
			try
			{
				prjNode = mNav.SelectSingleNode("ARCHlineXP/ProjectProperties");
			}
			catch
			{
				return false;
			}
				
			// The project name is the file name of ProjName without folder or extension, while
			// ProjectPath keeps the whole attribute value.
			mARCHlineProject = new Project(System.IO.Path.GetFileNameWithoutExtension(prjNode.SelectSingleNode("@ProjName").Value), mD);
				
			//Determine Save-Parameters
			mARCHlineProject.ProjectPath = prjNode.SelectSingleNode("@ProjName").Value;
			mARCHlineProject.UserName = prjNode.SelectSingleNode("@SerialNumber").Value;
			mARCHlineProject.NorthDirection = prjNode.SelectSingleNode("@Nord_direction").ValueAsDouble;
			String productVersion = prjNode.SelectSingleNode("@ProductName").Value;
			// After the prefix is removed the first four characters are parsed as the version, so
			// a product name ending in "2011 R2" gives 2011; anything shorter or non-numeric falls
			// back to 2010.
			String temp = productVersion.Replace("ARCHline.XP ", "");

			try
			{
				mARCHlineVersion = int.Parse(temp.Substring(0,4));
			}
			catch
			{
				mD.SendTraceMsg("Error reading Productversion, original String: " + productVersion);
				mARCHlineVersion = 2010;
			}

			// Layers are numbered 0, 1, 2 in document order; rooms, walls and openings later store
			// this Index after finding the layer by its name.
			XPathNodeIterator xpLayers = mNav.Select("/ARCHlineXP/Layers/*");
			int xpLayerCount = 0;
			while (xpLayers.MoveNext())
			{
				Layer layer;
				layer = new Layer(xpLayers.Current.SelectSingleNode("@Name").Value);
				layer.Index = xpLayerCount;
				xpLayerCount += 1;

				//Get Color
				int rCol = xpLayers.Current.SelectSingleNode("Color/@R").ValueAsInt;
				int gCol = xpLayers.Current.SelectSingleNode("Color/@G").ValueAsInt;
				int bCol = xpLayers.Current.SelectSingleNode("Color/@B").ValueAsInt;
				Color color = System.Drawing.Color.FromArgb(rCol, gCol, bCol);
				layer.Color = color;

				mARCHlineProject.AddLayer(layer);
			}
			
			//Determine Buildings
			XPathNodeIterator xpBuildings = mNav.Select("/ARCHlineXP/Buildings/*");
			while (xpBuildings.MoveNext())
			{
				// Unless the isActivated flag is set, a building is added only while the project
				// still has none, so just the first building in the document is taken.
				if (mD.isActivated || mARCHlineProject.BuildingCount <= 0)
				{
					Building building = new Building(xpBuildings.Current.SelectSingleNode("@Name").Value);
					building.LevelInc = xpBuildings.Current.SelectSingleNode("@RelativeLevelInc").ValueAsDouble;
					// This Identifier is what rooms, walls and openings refer to through their
					// BuildingID attribute in GetBuildingByIndex.
					building.Index = System.Convert.ToInt32(xpBuildings.Current.SelectSingleNode("@Identifier").Value, mFormat);

					XPathNodeIterator xpFloors = xpBuildings.Current.Select("Floors/*");
					while (xpFloors.MoveNext())
					{
						Floor floor = new Floor(xpFloors.Current.SelectSingleNode("@Name").Value);
						// The Level attribute becomes the floor index that openings and rooms
						// match through their FloorIndex attribute.
						floor.Index = Convert.ToInt32(xpFloors.Current.SelectSingleNode("@Level").Value, mFormat);
						floor.Elevation = xpFloors.Current.SelectSingleNode("@Elevation").ValueAsDouble;
						floor.Height = xpFloors.Current.SelectSingleNode("@Height").ValueAsDouble;

						building.AddFloor(floor);
					}

					mARCHlineProject.AddBuilding(building);
				}
			}

			// With the chooser setting on, only buildings checked in the dialog get ImportIt;
			// every reader below skips buildings without it.
			if (mD.AppSettings.ALReader_ChooseBuildings)
			{
				BuildingChooseDlg buildingChooser = new BuildingChooseDlg();
				foreach (Building building in mARCHlineProject.Buildings)
				{
					buildingChooser.clbBuildings.Items.Add(building);
				}
				buildingChooser.ShowDialog();

				for (int i = 0; i < buildingChooser.clbBuildings.CheckedItems.Count; i++)
				{
					Building building = (Building) buildingChooser.clbBuildings.CheckedItems[i];
					building.ImportIt = true;
				}
				buildingChooser.Dispose();
			}
			else
			{
				foreach (Building building in mARCHlineProject.Buildings)
				{
					building.ImportIt = true;
				}
			}
			return true;
		}

		/// <summary>
		/// Reads every room book whose building is imported, with its outline, surfaces and user
		/// parameters, and adds it to that building; a room that throws is logged and skipped while
		/// the loop goes on.
		/// </summary>
		public void ReadRooms()
		{
			XPathNodeIterator xpRoombooks = mNav.Select("/ARCHlineXP/Roombooks/*");
			while (xpRoombooks.MoveNext())
			{
				RoomBook roombook = new RoomBook();
				try
				{
					// Creation methods 3 and 4 mark a gross room; every other value, including
					// unknown ones, is treated as a net room.
					switch (xpRoombooks.Current.SelectSingleNode("@CreationMethod").ValueAsInt)
					{						
						case 3:
						case 4:
							roombook.RoomBookType = RoomBook.RoomBookTypes.BruttoRoom;
							break;
						default:
							roombook.RoomBookType = RoomBook.RoomBookTypes.NettoRoom;
							break;
							
					}
					
					// Net rooms are only kept when beta features are switched on.
					if (! mD.AppSettings.App_BetaFeatures && roombook.RoomBookType != RoomBook.RoomBookTypes.BruttoRoom)
						continue;

					
					Building building = mARCHlineProject.GetBuildingByIndex(xpRoombooks.Current.SelectSingleNode("GeneralParams/Attributes/@BuildingID").ValueAsInt);
					if (building == null || !building.ImportIt)
						continue;

					roombook.UniqueID = xpRoombooks.Current.SelectSingleNode("@ID").Value;
					roombook.CadID = xpRoombooks.Current.SelectSingleNode("@ID").ValueAsInt;

					// A missing SetName attribute makes SelectSingleNode return null and .Value
					// throw, which is caught and replaced by "Kein Set".
					try
					{
						roombook.Setname = xpRoombooks.Current.SelectSingleNode("@SetName").Value;
					} 
					catch
					{
						roombook.Setname = "Kein Set";
					}
				
					mARCHlineProject.AddSet(new PrimitiveSet(roombook.Setname, Primitive.PrimitiveType.RoomBook));
				
					roombook.Floor = xpRoombooks.Current.SelectSingleNode("GeneralParams/Attributes/@FloorIndex").ValueAsInt;
					roombook.Layer = mARCHlineProject.GetLayerByName(xpRoombooks.Current.SelectSingleNode("GeneralParams/Attributes/@LayerName").Value).Index;
					roombook.Name = xpRoombooks.Current.SelectSingleNode("@RoomName").Value;
					
					roombook.HatchColor = this.ARCHlineColorIndexToColor(xpRoombooks.Current.SelectSingleNode("@HatchColor").ValueAsInt);
					roombook.SolidColor = this.ARCHlineColorIndexToColor(xpRoombooks.Current.SelectSingleNode("@VolumeSolidCol").ValueAsInt);
					
					roombook.Zone = mARCHlineProject.AddZone(xpRoombooks.Current.SelectSingleNode("@FlatName").Value);
					roombook.EnergyArea = xpRoombooks.Current.SelectSingleNode("@OfficialArea").ValueAsDouble;
					roombook.BruttoVolume = xpRoombooks.Current.SelectSingleNode("@OfficialVol").ValueAsDouble;

					// Only logged; the room is still read and its height below is computed from
					// the zero volume.
					if (roombook.BruttoVolume < mSignificantDecimals)
					{
						mD.SendTraceMsg(String.Format("FATAL: Bruttovolume of Room {0} is ZERO!!!", roombook.CadID));
					}

					// Mean clear height from volume over area, for example 75 over 25 gives 3;
					// with an OfficialArea of 0 the double division yields infinity or NaN rather
					// than throwing.
					roombook.Height = roombook.BruttoVolume / roombook.EnergyArea;
					
					XPathNavigator polyNav = xpRoombooks.Current.SelectSingleNode("Boundary");
					roombook.Profile = new ADEProfile(polyNav.OuterXml, polyNav.Name);
					roombook.ClipperPolygon = new ClipperPolygon(polyNav.OuterXml, polyNav.Name);

					roombook.HasRoundSegments = roombook.Profile.hasRoundParts;
					// Length is the longest segment of the outline and Width is whatever makes
					// Length times Width equal the area, for example 20 over 5 gives 4.
					roombook.Length = roombook.Profile.GetLongestPart();
					roombook.Width = roombook.EnergyArea / roombook.Length;
					roombook.CorrespondingWalls = ReadList(xpRoombooks.Current.SelectSingleNode("WallIDs"));

					// Each GenSurfaces child becomes a RoomAreaItem whose Index counts from 0 in
					// document order.
					XPathNodeIterator xpSurfaces = xpRoombooks.Current.Select("GenSurfaces/*");
					int areaCount = 0;
					while (xpSurfaces.MoveNext())
					{
						RoomAreaItem aItem = new RoomAreaItem();
						aItem.Area = xpSurfaces.Current.SelectSingleNode("@SurfaceArea").ValueAsDouble;
						aItem.Origin = ReadPoint3D(xpSurfaces.Current.SelectSingleNode("r0"));
						aItem.VectorA = ReadVector3D(xpSurfaces.Current.SelectSingleNode("a"));
						aItem.VectorB = ReadVector3D(xpSurfaces.Current.SelectSingleNode("b"));

						aItem.NormalDirection = mGeo.DirectionOfVector(aItem.VectorA);
						aItem.Index = areaCount;

						// the boundary of the surface is the face profile at the same position
						XPathNodeIterator xpSurfaceBoundaries = xpRoombooks.Current.Select("FaceProfiles/*");
						int boundaryIndex = 0;
						xpSurfaceBoundaries.MoveNext();
						while (boundaryIndex != areaCount)
						{
							boundaryIndex++;
							xpSurfaceBoundaries.MoveNext();
						}
						XPathNavigator xpSurfaceBoundary = xpSurfaceBoundaries.Current;

						aItem.ADEProfile = new ADEProfile(xpSurfaceBoundary.OuterXml, xpSurfaceBoundary.Name);
						aItem.ClipperPolygon = new ClipperPolygon(xpSurfaceBoundary.OuterXml, xpSurfaceBoundary.Name);
						// Only VectorA.Z and its complement sqrt(1 - z squared) enter, so the
						// angle depends on how steep the surface normal is and not on its compass
						// heading; ARCHlineToEnergy then sorts items by the exact values 90, 0 and
						// 180.
						aItem.Inclination = mGeo.DirectionOfVector(new Vector3D(aItem.VectorA.Z, -Math.Sqrt(1 - (Math.Pow(aItem.VectorA.Z, 2))),0)) * -1;

						roombook.AddAreaItem(aItem);
						areaCount++;
					}

					IEnumerator myEnum = this.ReadUserParams(xpRoombooks.Current.Select("UserParams/*"));
					while (myEnum.MoveNext())
					{
						roombook.AddUserParameter((UserParameter) myEnum.Current);
					}

					if (building != null)
						building.AddRoom(roombook);
				}
				catch (Exception ex)
				{
					// The room's ID attribute is read directly so the message works even when the
					// failure came before UniqueID was set.
					mD.SendTraceMsg(String.Format("Room {0} could not be read: {1}", xpRoombooks.Current.GetAttribute("ID", ""), ex.Message));
				}
			}
		}

		/// <summary>
		/// Reads every wall of an imported building with its outline, laminates, user parameters
		/// and the IDs of neighbour walls, doors and windows; unlike ReadRooms there is no per-wall
		/// try/catch, so a missing required attribute throws out of ReadWalls and ReadData.
		/// </summary>
		public void ReadWalls()
		{
			XPathNodeIterator xpWalls = mNav.Select("/ARCHlineXP/Walls/*");
			while (xpWalls.MoveNext())
			{

				Wall wall = new Wall();

				Building building = mARCHlineProject.GetBuildingByIndex(xpWalls.Current.SelectSingleNode("GeneralParams/Attributes/@BuildingID").ValueAsInt);
				if (building == null || !building.ImportIt)
					continue;

				wall.Floor = xpWalls.Current.SelectSingleNode("GeneralParams/Attributes/@FloorIndex").ValueAsInt;
				wall.Layer = mARCHlineProject.GetLayerByName(xpWalls.Current.SelectSingleNode("GeneralParams/Attributes/@LayerName").Value).Index;
				wall.ParentID = xpWalls.Current.SelectSingleNode("GeneralParams/@ParentID").ValueAsInt;

				wall.UniqueID = xpWalls.Current.SelectSingleNode("@ID").Value;
				wall.CadID = xpWalls.Current.SelectSingleNode("@ID").ValueAsInt;
				
				// An empty SetName becomes "Kein Set"; a missing attribute throws here instead.
				wall.Setname = xpWalls.Current.SelectSingleNode("@SetName").Value;
				if (wall.Setname == "")
					wall.Setname = "Kein Set";
				
				mARCHlineProject.AddSet(new PrimitiveSet(wall.Setname, Primitive.PrimitiveType.Wall));

				
				XPathNavigator wallNav = xpWalls.Current.SelectSingleNode("BaseBoundary");
				wall.Profile = new ADEProfile(wallNav.OuterXml, wallNav.Name);
				// The base outline is widened by an offset of 0.1 so later point-inside and
				// intersection tests in GetRoundWalls and GetCorrespondingWall still hit points
				// lying on the wall's edge.
				wall.ClipperPolygon = new ClipperPolygon(wall.Profile).CreateOffset(0.1);
				
				wall.IsWallRound = wall.Profile.hasRoundParts;

				wall.AvgHeight = xpWalls.Current.SelectSingleNode("@avHeight").ValueAsDouble;
				wall.AvgWidth = xpWalls.Current.SelectSingleNode("@avWidth").ValueAsDouble;
				wall.TotalWidth = xpWalls.Current.SelectSingleNode("@TotalWidth").ValueAsDouble;
				wall.Length = xpWalls.Current.SelectSingleNode("@Length1").ValueAsDouble;
				wall.Length2 = xpWalls.Current.SelectSingleNode("@Length2").ValueAsDouble;
				wall.Direction = xpWalls.Current.SelectSingleNode("@Direction").ValueAsDouble;
				wall.StartPoint = ReadPoint3D(xpWalls.Current.SelectSingleNode("StartPoint"));
				wall.EndPoint = ReadPoint3D(xpWalls.Current.SelectSingleNode("EndPoint"));
				wall.Orientation = xpWalls.Current.SelectSingleNode("@Compass").ValueAsDouble;
				// Walls are always stored as vertical, which the frontal profile conversions in
				// FixOpeningProfile and the connection methods rely on.
				wall.Inclination = 90;

				IEnumerator myEnum = this.ReadUserParams(xpWalls.Current.Select("UserParams/*"));
				while (myEnum.MoveNext())
				{
					wall.AddUserParameter((UserParameter) myEnum.Current);
				}

				XPathNodeIterator xpLaminates = xpWalls.Current.Select("Laminates/*");
				int lamCount = 0;
				while (xpLaminates.MoveNext())
				{
					Laminate laminate = new Laminate();
					laminate.Index = lamCount;
					laminate.Width = xpLaminates.Current.SelectSingleNode("@Width").ValueAsDouble;
					laminate.BaseHeight = xpLaminates.Current.SelectSingleNode("@BaseHeight").ValueAsDouble;
					laminate.Height = xpLaminates.Current.SelectSingleNode("@Height").ValueAsDouble;
					laminate.Length1 = xpLaminates.Current.SelectSingleNode("@Length1").ValueAsDouble;
					laminate.Length2 = xpLaminates.Current.SelectSingleNode("@Length2").ValueAsDouble;
					laminate.Name = xpLaminates.Current.SelectSingleNode("@Name").Value;

					wall.AddLaminate(laminate);

					lamCount++;
				}

				// Base height and height come from the first laminate only, so a wall needs at
				// least one laminate.
				wall.BaseHeight = ((Laminate)wall.Laminates[0]).BaseHeight;
				wall.Height = ((Laminate)wall.Laminates[0]).Height;

				// The ID lists are separated by single spaces; a missing node or an entry that
				// does not parse is swallowed silently, leaving the IDs added before it, so "12 34
				// x" adds 12 and 34.
				try
				{
					string idString = xpWalls.Current.SelectSingleNode("ConnectedWallIds").Value;
					if (!String.IsNullOrEmpty(idString))
					{
						foreach (string id in idString.Split(' '))
							wall.AddNeighborWall(int.Parse(id));
					}
				}
				catch { }

				try
				{
					string idString = xpWalls.Current.SelectSingleNode("DoorIds").Value;
					if (!String.IsNullOrEmpty(idString))
					{
						foreach (string id in idString.Split(' '))
							wall.AddDoor(int.Parse(id));
					}
				}
				catch { }

				try
				{
					string idString = xpWalls.Current.SelectSingleNode("WindowIds").Value;
					if (!String.IsNullOrEmpty(idString))
					{
						foreach (string id in idString.Split(' '))
							wall.AddWindow(int.Parse(id));
					}
				}
				catch { }


				if (building != null)
					building.AddWall(wall);
			}
		}

		/// <summary>
		/// Reads windows when the flag is true and doors otherwise, filling size, position, hot
		/// spots, reference point and orientation for each opening of an imported building.
		/// </summary>
		public void ReadOpenings(bool windows)
		{
			XPathNodeIterator xpOpenings;
			if (windows)
				xpOpenings = mNav.Select("/ARCHlineXP/Windows/*");
			else
				xpOpenings = mNav.Select("/ARCHlineXP/Doors/*");
			
			while (xpOpenings.MoveNext())
			{
				Opening opening = new Opening(windows);

				Building building = mARCHlineProject.GetBuildingByIndex(xpOpenings.Current.SelectSingleNode("GeneralParams/Attributes/@BuildingID").ValueAsInt);
				if (building != null && building.ImportIt)
				{
					opening.Floor = xpOpenings.Current.SelectSingleNode("GeneralParams/Attributes/@FloorIndex").ValueAsInt;
					opening.CadID = xpOpenings.Current.SelectSingleNode("@ID").ValueAsInt;
					opening.WallID = xpOpenings.Current.SelectSingleNode("GeneralParams/@ParentID").ValueAsInt;
					opening.Layer = mARCHlineProject.GetLayerByName(xpOpenings.Current.SelectSingleNode("GeneralParams/Attributes/@LayerName").Value).Index;
				
					try
					{
						opening.Setname = xpOpenings.Current.SelectSingleNode("@SetName").Value;
					}
					catch
					{
						opening.Setname = "Kein Set";
					}

					// Only doors read a DoorType attribute; both kinds register their set with the
					// matching primitive type.
					if (windows)
						mARCHlineProject.AddSet(new PrimitiveSet(opening.Setname, Primitive.PrimitiveType.Window));
					else
					{
						opening.DoorType = xpOpenings.Current.SelectSingleNode("@DoorType").ValueAsInt;
						mARCHlineProject.AddSet(new PrimitiveSet(opening.Setname, Primitive.PrimitiveType.Door));
					}

					opening.Name = xpOpenings.Current.SelectSingleNode("@FullName").Value;
					if (opening.Name.Equals(""))
						opening.Name = "FreeForm";
					opening.Height = xpOpenings.Current.SelectSingleNode("@Height").ValueAsDouble;
					opening.Length = xpOpenings.Current.SelectSingleNode("@FrameWidth").ValueAsDouble;
					// Only versions 2010 and 2011 set WallDistance, each from a differently named
					// attribute; for other versions it keeps the value the Opening constructor
					// gives it.
					if(mARCHlineVersion == 2010)
						opening.WallDistance = xpOpenings.Current.SelectSingleNode("@Position").ValueAsDouble;
					if (mARCHlineVersion == 2011)
						opening.WallDistance = xpOpenings.Current.SelectSingleNode("@DistanceFromWallEndPt").ValueAsDouble;		
					opening.OpeningDirection = xpOpenings.Current.SelectSingleNode("@OpeningDir").ValueAsInt;
					opening.ParapetHeight = xpOpenings.Current.SelectSingleNode("@ParapetHeight").ValueAsDouble;
					opening.IsRoofWindow = xpOpenings.Current.SelectSingleNode("@isRoofWindow").ValueAsBoolean;
					opening.IsShoulderTop = xpOpenings.Current.SelectSingleNode("@isShoulderOnTop").ValueAsBoolean;
					opening.IsShoulderAround = xpOpenings.Current.SelectSingleNode("@isShoulderAround").ValueAsBoolean;
					opening.PositionFromEnd = xpOpenings.Current.SelectSingleNode("@OpeningFromRight").ValueAsBoolean;
					opening.EnergyArea = xpOpenings.Current.SelectSingleNode("@Area").ValueAsDouble;
					// When the reported area exceeds frame width times height by more than 0.1,
					// height is rederived from area and width: Area 2.5 with width 1.0 and height
					// 2.0 differs by 0.5, so height becomes 2.5; the height is never lowered here.
					if (opening.EnergyArea - (opening.Length * opening.Height) > 0.1)
					{
						opening.Height = opening.EnergyArea / opening.Length;
					}

					XPathNavigator profileNav = xpOpenings.Current.SelectSingleNode("FrontProfile");
					opening.Profile = new ADEProfile(profileNav.OuterXml, profileNav.Name);
					opening.ClipperPolygon = new ClipperPolygon(profileNav.OuterXml, profileNav.Name);

					XPathNodeIterator xpBoundBoxes = xpOpenings.Current.Select("BoundBox/*");
					// A bounding box with more than two corners supplies the hot spots directly,
					// read from its first four children; roof windows and smaller boxes ask the
					// CAD application for the _hotspot0 to _hotspot3 variables instead, with Z set
					// to 0.
					if (xpBoundBoxes.Count > 2 && ! opening.IsRoofWindow)
					{
						xpBoundBoxes.MoveNext();
						opening.HotSpot0 = ReadPoint3D(xpBoundBoxes.Current);
						xpBoundBoxes.MoveNext();
						opening.HotSpot1 = ReadPoint3D(xpBoundBoxes.Current);
						xpBoundBoxes.MoveNext();
						opening.HotSpot2 = ReadPoint3D(xpBoundBoxes.Current);
						xpBoundBoxes.MoveNext();
						opening.HotSpot3 = ReadPoint3D(xpBoundBoxes.Current);
					}
					else
					{
						ADEVariable var = new ADEVariable();
						ADEPoint hs0 = var.GetPointVariable(opening.CadID, "_hotspot0");
						ADEPoint hs1 = var.GetPointVariable(opening.CadID, "_hotspot1");
						ADEPoint hs2 = var.GetPointVariable(opening.CadID, "_hotspot2");
						ADEPoint hs3 = var.GetPointVariable(opening.CadID, "_hotspot3");
						opening.HotSpot0 = new Point3D(hs0.X, hs0.Y, 0);
						opening.HotSpot1 = new Point3D(hs1.X, hs1.Y, 0);
						opening.HotSpot2 = new Point3D(hs2.X, hs2.Y, 0);
						opening.HotSpot3 = new Point3D(hs3.X, hs3.Y, 0);
					}
				

					Point3D pt;
					// A missing ProfileReferencePoint node makes ReadPoint3D throw, so the first
					// hot spot is used instead.
					try
					{
						pt = this.ReadPoint3D(xpOpenings.Current.SelectSingleNode("ProfileReferencePoint"));
					}
					catch
					{
						pt = opening.HotSpot0;
					}

					// Point3D is a struct, so setting pt.Z changes only this copy and never
					// HotSpot0; the height becomes floor elevation plus parapet height.
					if (building != null)
					{
						double elev = building.GetFloorByIndex(opening.Floor).Elevation;
						pt.Z = elev + opening.ParapetHeight;
					}
					opening.ReferencePoint = pt;

					// define Orientation:
					try
					{
						opening.Orientation = xpOpenings.Current.SelectSingleNode("@Compass").ValueAsDouble;
					}
					catch
					{
						opening.Orientation = 0.0;
					}
					// The Compass value read above is replaced by the direction from HotSpot0 to
					// HotSpot1 turned by 90 degrees, so a line direction of 45 gives
					// FixAngle(-45), which is 315.
					opening.Orientation = mGeo.DirectionOfLine(opening.HotSpot0, opening.HotSpot1);
					opening.Orientation = this.FixAngle(opening.Orientation - 90);
					if (building != null)
						building.AddOpening(opening);
				}
			}
		}

		/// <summary>
		/// Entries missing Code, Description or Value throw on .Value and are skipped; the result
		/// is an enumerator over the parameters that were complete.
		/// </summary>
		public IEnumerator ReadUserParams(XPathNodeIterator paramNode)
		{
			ArrayList ret = new ArrayList();
			while (paramNode.MoveNext())
			{
				UserParameter param = new UserParameter();
				try
				{
					param.Name = paramNode.Current.SelectSingleNode("@Code").Value;
					param.Description = paramNode.Current.SelectSingleNode("@Description").Value;
					param.Value = paramNode.Current.SelectSingleNode("@Value").Value;
					ret.Add(param);
				}
				catch
				{
				}
			}
			return ret.GetEnumerator();
		}

		/// <summary>
		/// Returns null for a missing node and an empty list for an empty one; otherwise splits on
		/// single spaces, so "3 7 12" gives 3, 7 and 12, while two spaces in a row produce an empty
		/// entry that Convert.ToInt32 rejects with an exception.
		/// </summary>
		public ArrayList ReadList(XPathNavigator listNode)
		{
			if (listNode == null)
				return null;

			ArrayList ret = new ArrayList();
			if (!System.String.IsNullOrEmpty(listNode.InnerXml))
				foreach (string entry in listNode.InnerXml.Split(' '))
				{
					ret.Add(Convert.ToInt32(entry));
				}

			return ret;
		}

		/// <summary>
		/// x and y are required and throw when absent; a missing z becomes 0, so plan points
		/// without height are accepted.
		/// </summary>
		private Point3D ReadPoint3D(XPathNavigator pointNode)
		{
			double x = pointNode.SelectSingleNode("@x").ValueAsDouble;
			double y = pointNode.SelectSingleNode("@y").ValueAsDouble;
			double z;
			try
			{
				z = pointNode.SelectSingleNode("@z").ValueAsDouble;
			}
			catch
			{
				z = 0;
			}
			return new Point3D(x, y, z);
		}
		
		/// <summary>
		/// All three components are required; there is no default as in ReadPoint3D.
		/// </summary>
		private Vector3D ReadVector3D(XPathNavigator pointNode)
		{
			double x = pointNode.SelectSingleNode("@vx").ValueAsDouble;
			double y = pointNode.SelectSingleNode("@vy").ValueAsDouble;
			double z = pointNode.SelectSingleNode("@vz").ValueAsDouble;
			return new Vector3D(x, y, z);
		}

		/// <summary>
		/// Scans every Variable child; when several share the name the last one wins, and "" is
		/// returned when none matches.
		/// </summary>
		private string ReadVariable(XPathNavigator variablesNode, string varName)
		{
			string ret = "";
			XPathNodeIterator xpVars = variablesNode.Select("Variable");
			while (xpVars.MoveNext())
			{
				if (xpVars.Current.SelectSingleNode("@Name").Value.Equals(varName))
					ret = xpVars.Current.Value;
			}
			return ret;
		}

		/// <summary>
		/// Negative indexes are made positive first; values below 256 select a line of the palette
		/// file, whose fields 1 to 3 give red, green and blue, while larger values are split into
		/// bytes, red lowest.
		/// </summary>
		private Color ARCHlineColorIndexToColor(int colIndex)
		{
			colIndex = Math.Abs(colIndex);
			int r = 0, g = 0, b = 0;
			if (colIndex < 256)
			{
				// The palette file is opened and read in full on every call below 256, and lines
				// are split on CRLF only.
				TextReader tr = new StreamReader(mD.AppExePath + "\\DATA\\ALColors.txt");
				string[] lines = tr.ReadToEnd().Split(new string[] {"\r\n"}, StringSplitOptions.None);
				string line = lines[colIndex].Trim();
				string[] col = line.Split(' ');
				r = int.Parse(col[1]);
				g = int.Parse(col[2]);
				b = int.Parse(col[3]);
			}
			else
			{
				// Example: 197121 gives r = 1, then 197120 / 256 % 256 gives g = 2, then 197118 /
				// 256 / 256 % 256 gives b = 3 through integer division.
				r = colIndex % 256;
				colIndex -= r;
				g = (colIndex / 256) % 256;
				colIndex -= g;
				b = ((colIndex / 256) / 256) % 256;
			}
			return Color.FromArgb(r, g, b);
		}
		#endregion

		#region ARCHline-Energy
//=============================================================================
		private void ARCHlineToEnergy()
		{
			// Builds the energy project: copies project data, creates one energy building per CAD
			// building, sorts each room's surfaces into walls, slabs and roof planes, and removes
			// repeated openings at the end of each building.
			mEnergyProject = new Project(mARCHlineProject.ProjectName, mD);
			mEnergyProject.NorthDirection = mARCHlineProject.NorthDirection;
			mEnergyProject.UserName = mARCHlineProject.UserName;
			mEnergyProject.ProjectPath = mARCHlineProject.ProjectPath;
			// Layers, zones and sets are taken over from the CAD project as they are.
			mEnergyProject.Layers = mARCHlineProject.Layers;
			mEnergyProject.Zones = mARCHlineProject.Zones;
			mEnergyProject.Sets = mARCHlineProject.Sets;

			IEnumerator arcBuildingEnum = mARCHlineProject.BuildingEnumerator;
			while (arcBuildingEnum.MoveNext())
			{
				Building arcBuilding = (Building)arcBuildingEnum.Current;

				Building enBuilding = new Building(arcBuilding.Name);
				enBuilding.Index = arcBuilding.Index;
				enBuilding.LevelInc = arcBuilding.LevelInc;
				enBuilding.Floors = arcBuilding.Floors;
				// Buildings that were not imported still get an energy building, but they have no
				// rooms because the readers skipped them.
				enBuilding.ImportIt = arcBuilding.ImportIt;
				this.mEnergyProject.AddBuilding(enBuilding);

				IEnumerator roomEnum = arcBuilding.RoomEnumerator;
				while (roomEnum.MoveNext())
				{
					ArrayList walls = new ArrayList();
					RoomBook room = (RoomBook)roomEnum.Current;

					mD.SendDebugMsg("Working on Room: " + room.CadID);

					enBuilding.AddRoom(room);

					int slabCount = 0;

					IEnumerator areaEnum = room.AreaItemEnumerator;
					while (areaEnum.MoveNext())
					{
						RoomAreaItem aItem = (RoomAreaItem)areaEnum.Current;

						// Items are sorted by exact inclination values, so only surfaces at
						// exactly 90 degrees go to the wall assignment, exactly 0 or 180 become
						// slabs, and every other angle becomes a roof plane.
						if (aItem.Inclination == 90) // Vertical element
						{
							mGeo.Set2DBaseLine(ref aItem);
							walls.Add(aItem);
						}
						else if (aItem.Inclination == 0 || aItem.Inclination == 180) // floor or ceiling
						{
							mD.SendDebugMsg("Found Slab");
							Slab tempSlab = new Slab();
							tempSlab.Setname = "Kein Set";
							tempSlab.EnergyArea = aItem.Area;
							tempSlab.NettoArea = tempSlab.EnergyArea;
							tempSlab.Length = aItem.ADEProfile.GetLongestPart();
							tempSlab.Height = tempSlab.EnergyArea / tempSlab.Length;
							// Inclination 0 is stored as the upper slab and 180 as the lower one.
							tempSlab.Position = (aItem.Inclination == 0 ? Slab.SlabPosition.upper : Slab.SlabPosition.lower);
							tempSlab.Floor = room.Floor;
							tempSlab.Layer = room.Layer;
							tempSlab.RoomID = room.CadID;
							// The ID joins the room CadID, "000" and the counter as decimal text
							// and casts the parsed long to int without overflow checks, so room
							// 512 with counter 2 gives 5120002; longer results wrap silently.
							tempSlab.CadID = unchecked((int)long.Parse(room.CadID.ToString() + "000" + slabCount.ToString()));
							tempSlab.Profile = aItem.ADEProfile;
							tempSlab.ClipperPolygon = aItem.ClipperPolygon;
							tempSlab.ReferencePoint = aItem.Origin;
							tempSlab.NormalVector = aItem.VectorA;
							tempSlab.TransformVector = aItem.VectorB;
							// Triangles and UniqueID are computed last because both read the
							// profile, vectors, reference point and IDs assigned above.
							tempSlab.Triangs3D = this.Get3dTriangles(tempSlab);
							tempSlab.UniqueID = CreateUniqueID(tempSlab);
							tempSlab.Inclination = aItem.Inclination;

							enBuilding.AddSlab(tempSlab);
							slabCount++;
						}
						else // roof
						{
							RoofPlane tempPlane = new RoofPlane();
							tempPlane.Setname = "Kein Set";

							tempPlane.EnergyArea = aItem.Area;
							tempPlane.NettoArea = tempPlane.EnergyArea;
							tempPlane.Length = aItem.ADEProfile.GetLongestPart();
							tempPlane.Height = tempPlane.EnergyArea / tempPlane.Length;
							tempPlane.Inclination = aItem.Inclination;
							tempPlane.Direction = mGeo.DirectionOfVector(aItem.VectorA);
							// Orientation is the compass bearing of the plane's downslope
							// direction relative to the project's north, via CalculateOrientation.
							tempPlane.Orientation = CalculateOrientation(tempPlane.Direction);
							
							tempPlane.Floor = room.Floor;
							tempPlane.Layer = room.Layer;
							tempPlane.RoomID = room.CadID;
							// Roof planes use "001" instead of "000" and share slabCount with
							// slabs, so room 512 with counter 3 gives 5120013.
							tempPlane.CadID = unchecked((int)long.Parse(room.CadID.ToString() + "001" + slabCount.ToString()));
							tempPlane.Profile = aItem.ADEProfile;
							tempPlane.ClipperPolygon = aItem.ClipperPolygon;
							tempPlane.ReferencePoint = aItem.Origin;
							tempPlane.NormalVector = aItem.VectorA;
							tempPlane.TransformVector = aItem.VectorB;
							
							tempPlane.Triangs3D = this.Get3dTriangles(tempPlane);
							tempPlane.UniqueID = CreateUniqueID(tempPlane);

							enBuilding.AddRoofPlane(tempPlane);

							// Runs after the plane is added and its UniqueID set, because matching
							// roof windows copy that ID and the plane's orientation.
							this.FindRoofWindows(arcBuilding, ref enBuilding, ref tempPlane, aItem);

							slabCount++;
						}
					}

					// Only the vertical items collected above reach the wall assignment.
					AssignWalls(arcBuilding, ref enBuilding, room, walls);
				}
				// An opening can reach enBuilding more than once, for example from several rooms'
				// walls, since AddOpenings checks only doors for an existing copy; this keeps one
				// per CadID.
				DeleteMultipleOpenings(ref enBuilding);
			}
		}

		/// <summary>
		/// Keeps the first opening for each CadID in list order and drops later ones with the same
		/// CadID, comparing each against all kept ones.
		/// </summary>
		private void DeleteMultipleOpenings(ref Building enBuilding)
		{
			ArrayList newOpenings = new ArrayList();
			foreach (Opening open in enBuilding.Openings)
			{
				bool isDuplicate = false;
				foreach (Opening op in newOpenings)
				{
					if (op.CadID == open.CadID)
					{
						isDuplicate = true;
						break;
					}
				}

				if (!isDuplicate)
					newOpenings.Add(open);
			}
			enBuilding.Openings = newOpenings;
		}
//==========================================================================================================================
		private void ManageHorizontalConnections(Building alBuilding, ref Building enBuilding)
		{
			foreach (Wall wall1 in enBuilding.Walls)
			{
				// A positive NeighborRoomID means the wall was already paired, so it is neither
				// the first nor the second partner again.
				if (wall1.NeighborRoomID > 0)
					continue; // Wall allready reassigned

				Vector3D n1v, n2v;
				double w1Slope;
				double w2Slope;
				bool someChange;
				ClipperPolygon p1, p2;
				ADEProfile np1, np2;
				double iArea;

				n1v = wall1.NormalVector;
				// Negating the first normal makes facing walls match: normals (1,0) and (-1,0)
				// become equal within the tolerance in the test below.
				n1v.Negate();
				n1v.Normalize();
				// r1v runs along wall1, perpendicular to its normal, so w1Slope is the direction
				// of wall1's line.
				System.Windows.Vector r1v = new System.Windows.Vector(n1v.Y, -n1v.X) * 10;

				w1Slope = mGeo.GetSlopeDegree(wall1.StartPoint.X, wall1.StartPoint.Y, wall1.StartPoint.X + r1v.X, wall1.StartPoint.Y + r1v.Y);

				someChange = false;

				foreach (Wall wall2 in enBuilding.Walls)
				{
					if (wall2.NeighborRoomID > 0)
						continue;

					if (wall2.RoomID == wall1.RoomID)
						continue;
				
					n2v = wall2.NormalVector;

					if (Math.Abs(n1v.X - n2v.X) > mSignificantDecimals || Math.Abs(n1v.Y - n2v.Y) > mSignificantDecimals)
						continue;

					// If the slope from wall1's start to wall2's start differs from wall1's own
					// slope, wall2 is not on that line and is only kept when both start points
					// coincide within the tolerance.
					w2Slope = mGeo.GetSlopeDegree(wall1.StartPoint.X, wall1.StartPoint.Y, wall2.StartPoint.X, wall2.StartPoint.Y);
					if (Math.Abs(w1Slope - w2Slope) > mSignificantDecimals) // Wall2 is NOT on the same Line as Wall1
					{
						Point3D s1 = wall1.StartPoint;
						if (Math.Abs(s1.X - wall2.StartPoint.X) > mSignificantDecimals) // They don´t share one point in ARCHline
							continue;
						if (Math.Abs(s1.Y - wall2.StartPoint.Y) > mSignificantDecimals) 
							continue;
					}

					p1 = new ClipperPolygon(wall1.Profile.GetFrontalProfile(wall1.NormalVector, wall1.TransformVector, wall1.ReferencePoint, wall1.Inclination));
					// wall2 uses the negated inclination, matching its normal that faces opposite
					// to wall1's.
					p2 = new ClipperPolygon(wall2.Profile.GetFrontalProfile(wall2.NormalVector, wall2.TransformVector, wall2.ReferencePoint, -wall2.Inclination));
					ClipperPolygon is1 = p1.Intersect(p2);

					double iArea1 = 0;
					if (is1.PolyCount > 0)
						iArea1 = is1.Area;
					
					// Overlaps of 0.1 or less are ignored, so walls touching only along an edge
					// stay unpaired.
					if (Math.Abs(iArea1) <= mSignificantDecimals)
						continue;

					np1 = p1.Difference(p2).ToADEProfile();
					np2 = p2.Difference(p1).ToADEProfile();

					string wall1uid = wall1.UniqueID;
					string wall2uid = wall2.UniqueID;
					// Both halves of a shared face get this ID, built by mD.GetMD5Hash from the
					// two original UniqueIDs joined by "-".
					string pairUid = mD.GetMD5Hash(wall1.UniqueID + "-" + wall2.UniqueID);

					someChange = true;
					iArea = iArea1;

					// When the overlap equals a wall's whole front area within the tolerance, the
					// whole wall becomes the inner wall; otherwise it keeps the difference and a
					// clone gets the overlap, so a 12 area wall with an 8 overlap keeps 4 and the
					// clone gets 8.
					bool faceIsContained = Math.Abs(iArea1 - p1.Area) < mSignificantDecimals;
					bool otherIsContained = Math.Abs(iArea1 - p2.Area) < mSignificantDecimals;
					Wall newWall = null;
					Wall newWall2 = null;

					if (faceIsContained)
					{
						wall1.NeighborRoomID = wall2.RoomID;
						wall1.UniqueID = pairUid;
					}
					else
					{
						ADEProfile wallProf = np1.GetRealProfileFromFrontal(wall1.NormalVector, wall1.TransformVector, wall1.ReferencePoint, -wall1.Inclination);

						// A difference with no loops left means nothing outer remains, so the wall
						// is treated as fully shared.
						if (wallProf.LoopCount < 1)
						{
							wall1.NeighborRoomID = wall2.RoomID;
							wall1.UniqueID = pairUid;
						}
						else
						{
							wall1.Profile = wallProf;
							UpdatePrimProperties(wall1, wall1.EnergyArea - iArea);
							newWall = (Wall) wall1.Clone();

							newWall.Profile = is1.ToADEProfile().GetRealProfileFromFrontal(wall1.NormalVector, wall1.TransformVector, wall1.ReferencePoint, -wall1.Inclination);
							newWall.NeighborRoomID = wall2.RoomID;
							newWall.UniqueID = pairUid;
							UpdatePrimProperties(newWall, iArea);
							enBuilding.AddWall(newWall);
						}
					}

					if (otherIsContained)
					{
						wall2.NeighborRoomID = wall1.RoomID;
						wall2.UniqueID = pairUid;
					}
					else
					{
						ADEProfile wallProf = np2.GetRealProfileFromFrontal(wall2.NormalVector, wall2.TransformVector,
						                                                    wall2.ReferencePoint, wall2.Inclination);
						if (wallProf.LoopCount < 1)
						{
							wall2.NeighborRoomID = wall1.RoomID;
							wall2.UniqueID = pairUid;
						}
						else
						{
							wall2.Profile = wallProf;
							UpdatePrimProperties(wall2, wall2.EnergyArea - iArea);
							newWall2 = (Wall)wall2.Clone();
							newWall2.UniqueID = pairUid;
							newWall2.Profile = is1.ToADEProfile().GetRealProfileFromFrontal(wall2.NormalVector, wall2.TransformVector,
							                                                          wall2.ReferencePoint, wall2.Inclination);
							newWall2.NeighborRoomID = wall1.RoomID;
							UpdatePrimProperties(newWall2, iArea);
							enBuilding.AddWall(newWall2);
						}
					}

					// Openings that were on either original wall move to wall1 when more than half
					// of their area lies in wall1's new profile, or to the new inner piece when
					// they touch it.
					foreach (Opening opening in enBuilding.Openings)
					{
						if (opening.UniqueWallID == wall1uid || opening.UniqueWallID == wall2uid)
						{
							if (new ClipperPolygon(wall1.Profile).Intersect(new ClipperPolygon(opening.Profile)).Area > opening.EnergyArea / 2)
								opening.UniqueWallID = wall1.UniqueID;
							else if (newWall != null && new ClipperPolygon(newWall.Profile).Intersect(new ClipperPolygon(opening.Profile)).PolyCount > 0)
								opening.UniqueWallID = newWall.UniqueID;
						}
					}
				}

				// Recomputes length, height and triangles once for wall1 after all its partners
				// have been processed.
				if (someChange)
				{
					UpdatePrimProperties(wall1, wall1.EnergyArea);
				}
			}

			if (mD.AppSettings.ALReader_SplitMultiAreas)
				foreach (Wall wall in enBuilding.Walls)
				{
					SplitMultipleAreas(wall, ref enBuilding);
				}
		}

		/// <summary>
		/// Same pairing as ManageHorizontalConnections for slabs of different rooms: facing
		/// normals, same height within the tolerance and an overlap larger than 0.1 become inner
		/// slabs with a shared pair ID.
		/// </summary>
		private void ManageVerticalConnections(Building alBuilding, ref Building enBuilding)
		{
			foreach (Slab slab1 in enBuilding.Slabs)
			{
				if (slab1.NeighborRoomID > 0)
					continue;

				Vector3D n1v, n2v;
				bool someChange;
				ClipperPolygon p1, p2;
				ADEProfile np1 = null;
				ADEProfile np2;
				double iArea;

				n1v = slab1.NormalVector;
				n1v.Negate();
				n1v.Normalize();

				someChange = false;

				foreach (Slab slab2 in enBuilding.Slabs)
				{
					if (slab2.NeighborRoomID > 0)
						continue;

					if (slab2.RoomID == slab1.RoomID)
						continue;


					n2v = slab2.NormalVector;

					// For horizontal slabs the X and Y normal components are both near zero, so
					// this test admits most pairs and the height test below does the filtering.
					if (Math.Abs(n1v.X - n2v.X) > mSignificantDecimals || Math.Abs(n1v.Y - n2v.Y) > mSignificantDecimals)
						continue;

					// Slabs only pair when their reference points lie at the same height within
					// 0.1.
					if (Math.Abs(slab1.ReferencePoint.Z - slab2.ReferencePoint.Z) > mSignificantDecimals) // Slab2 is NOT on the same Line as Slab1
					{
						continue;
					}

					p1 = new ClipperPolygon(slab1.Profile.GetFrontalProfile(slab1.NormalVector, slab1.TransformVector, slab1.ReferencePoint, slab1.Inclination));
					p2 = new ClipperPolygon(slab2.Profile.GetFrontalProfile(slab2.NormalVector, slab2.TransformVector, slab2.ReferencePoint, -slab2.Inclination));
					ClipperPolygon is1 = p1.Intersect(p2);

					double iArea1 = 0;
					if (is1.PolyCount > 0)
						iArea1 = is1.Area;

					if (Math.Abs(iArea1) <= mSignificantDecimals)
						continue;

					ADEProfile intersectionProfile = is1.ToADEProfile();
					np1 = p1.Difference(p2).ToADEProfile();
					np2 = p2.Difference(p1).ToADEProfile();

					string pairUid = mD.GetMD5Hash(slab1.UniqueID + "-" + slab2.UniqueID);

					someChange = true;
					iArea = iArea1;

					bool faceIsContained = Math.Abs(iArea1 - p1.Area) < mSignificantDecimals;
					bool otherIsContained = Math.Abs(iArea1 - p2.Area) < mSignificantDecimals;
					Slab newSlab = null;
					Slab newSlab2 = null;

					if (faceIsContained)
					{
						slab1.NeighborRoomID = slab2.RoomID;
						slab1.UniqueID = pairUid;
					}
					else
					{
						ADEProfile wallProf = np1.GetRealProfileFromFrontal(slab1.NormalVector, slab1.TransformVector, slab1.ReferencePoint, -slab1.Inclination);

						if (wallProf.LoopCount < 1)
						{
							slab1.NeighborRoomID = slab2.RoomID;
							slab1.UniqueID = pairUid;
						}
						else
						{
							slab1.Profile = wallProf;
							this.UpdatePrimProperties(slab1, slab1.EnergyArea - iArea);
							newSlab = (Slab) slab1.Clone();
							newSlab.Profile = intersectionProfile.GetRealProfileFromFrontal(slab1.NormalVector, slab1.TransformVector, slab1.ReferencePoint, -slab1.Inclination);
							newSlab.NeighborRoomID = slab2.RoomID;
							newSlab.UniqueID = pairUid;
							UpdatePrimProperties(newSlab, iArea);
							enBuilding.AddSlab(newSlab);
						}
					}

					if (otherIsContained)
					{
						slab2.NeighborRoomID = slab1.RoomID;
						slab2.UniqueID = pairUid;
					}
					else
					{
						ADEProfile wallProf = np2.GetRealProfileFromFrontal(slab2.NormalVector, slab2.TransformVector, slab2.ReferencePoint, slab2.Inclination);
						if (wallProf.LoopCount < 1)
						{
							slab2.NeighborRoomID = slab1.RoomID;
							slab2.UniqueID = pairUid;
						}
						else
						{
							slab2.Profile = wallProf;
							this.UpdatePrimProperties(slab2, slab2.EnergyArea - iArea);
							newSlab2 = (Slab)slab2.Clone();
							newSlab2.UniqueID = pairUid;
							newSlab2.Profile = intersectionProfile.GetRealProfileFromFrontal(slab2.NormalVector, slab2.TransformVector, slab2.ReferencePoint, slab2.Inclination);
							newSlab2.NeighborRoomID = slab1.RoomID;
							this.UpdatePrimProperties(newSlab2, iArea);
							enBuilding.AddSlab(newSlab2);
						}
					}
				}

				if (someChange)
				{
					UpdatePrimProperties(slab1, slab1.EnergyArea);
				}
			}

			if (mD.AppSettings.ALReader_SplitMultiAreas)
				foreach (Slab slab in enBuilding.Slabs)
				{
					SplitMultipleAreas(slab, ref enBuilding);
				}
		}
//==========================================================================================================================
		private void UpdatePrimProperties(Primitive prim, double area)
		{
			prim.EnergyArea = area;
			prim.Length = prim.Profile.GetLongestPart();
			if (prim.Length > mSignificantDecimals)
			{
				prim.Height = prim.EnergyArea / prim.Length;
				prim.Triangs3D = Get3dTriangles(prim);
			}
			else
			{
				mD.SendDebugMsg("Profile Error on updating Properties");
			}
		}

		private ArrayList Get3dTriangles(Primitive prim)
		{
			return Get3dTriangles(prim.Profile, prim.NormalVector, prim.TransformVector, prim.ReferencePoint);
		}

		/// <summary>
		/// Triangulates the profile placed in 3D by the normal, transform vector and reference
		/// point.
		/// </summary>
		private ArrayList Get3dTriangles(ADEProfile prof, Vector3D nv, Vector3D tv, Point3D rp)
		{
			return mGeo.Triangulate(new ClipperPolygon(prof), nv, tv, rp);
		}

		/// <summary>
		/// Derives the area from the profile itself instead of taking it from the caller.
		/// </summary>
		private void UpdatePrimProperties(Primitive prim)
		{
			this.UpdatePrimProperties(prim, new ClipperPolygon(prim.Profile).Area);
		}

		/// <summary>
		/// A profile with several loops is split; the first part stays on prim and each further
		/// part goes to a clone whose UniqueID gets "-1", "-2" and so on; a null result or a single
		/// part leaves prim unchanged.
		/// </summary>
		private void SplitMultipleAreas(Primitive prim, ref Building enBuilding)
		{
			if (prim.Profile.LoopCount > 1)
			{
				ArrayList aProf = prim.Profile.SplitToMulti(false);
				if (aProf == null)
					return;
				if (aProf.Count == 1)
					return;

				prim.Profile = (ADEProfile)aProf[0];
				this.UpdatePrimProperties(prim);
				for (int i = 1; i < aProf.Count; i++)
				{
					Primitive temp = (Primitive)prim.Clone();
					temp.Profile = (ADEProfile)aProf[i];
					UpdatePrimProperties(temp);
					temp.UniqueID = temp.UniqueID + "-" + i;
					enBuilding.AddPrimitive(temp);
				}
			}
		}

		/// <summary>
		/// Attaches the CAD building's roof windows to a roof plane: a window on the same floor
		/// whose first hot spot lies inside the plane's top view is taken off the plane's net area,
		/// linked to it and placed on its profile.
		/// </summary>
		private void FindRoofWindows(Building alBuilding, ref Building enBuilding, ref RoofPlane rPlane, RoomAreaItem rItem)
		{
			ADEProfile roofFace = rItem.ADEProfile.GetTopProfile(rItem.VectorA, rItem.VectorB, rItem.Origin);

			ClipperPolygon roofPoly = new ClipperPolygon(roofFace);

			foreach (Opening opening in alBuilding.Openings)
			{
				if (opening.IsRoofWindow)
				{
					if (opening.Floor != rPlane.Floor)
						continue;

					if (!roofPoly.IsInside(new ClipperPolygon(opening.HotSpot0.X, opening.HotSpot0.Y)))
						continue;

					mD.SendDebugMsg("RoofWindow found!");

					rPlane.NettoArea -= opening.EnergyArea;
					opening.UniqueWallID = rPlane.UniqueID;
					opening.Orientation = rPlane.Orientation;
					ADEProfile prof = opening.Profile;

					double newX1 = 0;
					double newY1 = 0;
					newX1 = rPlane.ReferencePoint.X;
					newY1 = rPlane.ReferencePoint.Y;
					double cX1 = opening.HotSpot0.X - newX1;
					double cY1 = opening.HotSpot0.Y - newY1;
					// The hot spot's offset from the plane's reference point is rotated by the
					// transform vector: with reference (10,0), hot spot (13,4) and transform (1,0)
					// the offset stays (3,4).
					double newX2 = cX1 * rPlane.TransformVector.X - cY1 * rPlane.TransformVector.Y;
					double newY2 = cX1 * rPlane.TransformVector.Y + cY1 * rPlane.TransformVector.X;
					// When the absolute transform components add up to more than 1 by over 0.1, as
					// for a diagonal vector like (0.707,0.707), the two coordinates are swapped.
					if ((Math.Abs(rPlane.TransformVector.X) + Math.Abs(rPlane.TransformVector.Y) - 1) > mSignificantDecimals)
					{
						double tempCoord = newX2;
						newX2 = newY2;
						newY2 = tempCoord;
					}
					newX2 = Math.Abs(newX2);
					newY2 = Math.Abs(newY2);

					// The offsets are made positive and then negated where the window profile
					// reaches beyond the plane profile's right or top edge, or where the plane's
					// left or bottom edge lies below 0.
					if (prof.Right > rPlane.Profile.Right || rPlane.Profile.Left < 0)
						newX2 *= -1;
					
					if (prof.Top > rPlane.Profile.Top || rPlane.Profile.Bottom < 0)
						newY2 *= -1;
					
					prof.Translate(newX2, newY2);
					// The triangles are placed at the surface origin shifted by VectorA, not at
					// the origin itself.
					opening.Triangs3D = Get3dTriangles(prof, rItem.VectorA, rItem.VectorB, new Point3D(rItem.Origin.X + rItem.VectorA.X, rItem.Origin.Y + rItem.VectorA.Y, rItem.Origin.Z + rItem.VectorA.Z));
					opening.NormalVector = rPlane.NormalVector;

					opening.Profile = prof;
					enBuilding.AddOpening(opening);
				}
			}
		}

		/// <summary>
		/// Turns a room's vertical surfaces into energy walls: round walls claim their surfaces
		/// first, then each remaining surface is split among nearby straight walls on the same
		/// floor and given its openings.
		/// </summary>
		private void AssignWalls(Building alBuilding, ref Building enBuilding, RoomBook room, ArrayList areaItems)
		{
			ArrayList cadWalls = new ArrayList();

			// Only add the VERTICAL surfaces to the walls
			ArrayList tAreaItems = new ArrayList();
			// Works on a copy, so GetRoundWalls can remove claimed items without changing the
			// caller's list.
			tAreaItems.AddRange(areaItems);

			if (room.HasRoundSegments)
			{
				cadWalls.Clear();
				foreach (Wall w in alBuilding.Walls)
				{
					if (w.Floor == room.Floor && w.IsWallRound)
						cadWalls.Add(w);
				}
				this.GetRoundWalls(room, ref tAreaItems, alBuilding, ref enBuilding, cadWalls);
			}
			
			
			// Walls filtern
			cadWalls.Clear();
			foreach (Wall w in alBuilding.Walls)
			{
				if (w.Floor == room.Floor && !w.IsWallRound)
					cadWalls.Add(w);
			}

			// keep only walls that touch the room along a noticeable length
			for (int i = cadWalls.Count - 1; i >= 0; i--)
			{
				Wall wall = (Wall)cadWalls[i];
				ClipperPolygon common = room.ClipperPolygon.Intersect(wall.ClipperPolygon.CreateOffset(10));
				if (common.GetLongestPart() <= 50)
					cadWalls.RemoveAt(i);
			}
			
			foreach (RoomAreaItem item in tAreaItems)
			{
				
				List<Wall> wa = GetWallsOnAreaItem(room, item, enBuilding, cadWalls);
				for (int j = 0; j < wa.Count; j++)
				{
					Wall wi = wa[j];
					// NettoArea is the piece's area minus the openings that AddOpenings places on
					// it.
					wi.NettoArea = this.AddOpenings(ref wi, alBuilding, ref enBuilding, item, room);
					enBuilding.AddWall(wi);
				}
			}
		}

		/// <summary>
		/// Gathers the room's surfaces that lie on round walls and groups them into sixteen compass
		/// sectors of 22.5 degrees per wall, placing the wall's openings into the matching sector;
		/// surfaces taken here are removed from rItems.
		/// </summary>
		private void GetRoundWalls(RoomBook room, ref ArrayList rItems, Building alBuilding, ref Building enBuilding, ArrayList roundWalls)
		{
			ArrayList wList = new ArrayList();
			wList.AddRange(roundWalls);

			foreach (Wall w in wList)
			{
				if (w.ClipperPolygon.Intersect(room.ClipperPolygon).PolyCount == 0)
					roundWalls.Remove(w);
				else
				{
					ADEVirPrim check = new ADEVirPrim();
					check.CreateLine(w.StartPoint.X, w.StartPoint.Y, w.EndPoint.X, w.EndPoint.Y);
					double wiLength = check.GetLength();
					// A wall whose straight start-to-end distance equals its first laminate's
					// Length1 exactly shows no curvature and is dropped.
					if (wiLength == ((Laminate)w.Laminates[0]).Length1)
						roundWalls.Remove(w);
				}	
			}

			if (roundWalls.Count == 0)
				return; // no roundWalls left

			// rItems filtern
			ArrayList list = new ArrayList();
			list.AddRange(rItems);
				
			// Iterates a copy so items can be removed from rItems inside the loop; an item is
			// claimed when its origin lies inside a round wall, is not that wall's start or end
			// and its absolute normal direction equals the wall's exactly.
			foreach (RoomAreaItem rItem in list)
			{
				ADEPoint testP = new ADEPoint((float) rItem.Origin.X, (float) rItem.Origin.Y);

				int w = 0;
				foreach (Wall wi in roundWalls)
				{
					if (wi.ClipperPolygon.IsInside(new ClipperPolygon(testP.X, testP.Y)))
					{
						if (!testP.Equals(wi.StartPoint) && !testP.Equals(wi.EndPoint) && Math.Abs(wi.NormalDirection) == Math.Abs(rItem.NormalDirection))
						{
							wi.AreaItems.Add(rItem);
							rItems.Remove(rItem);
						}
					}
					w++;
				}
			}
				
			
			foreach (Wall w in roundWalls)
			{
				ArrayList openings = new ArrayList();

				foreach (int id in w.Windows)
				{
					openings.Add(alBuilding.GetPrimitiveByCadID(id));
				}

				foreach (int id in w.Doors)
				{
					openings.Add(alBuilding.GetPrimitiveByCadID(id));
				}

				ArrayList newWalls = new ArrayList();
				// One empty wall per sector of 360 / 16 = 22.5 degrees, oriented to the sector's
				// middle through CalculateOrientation.
				for (int i = 0; i < 16; i++)
				{
					Wall newWall = new Wall();
					newWall.CadID = w.CadID;
					newWall.RoomID = room.CadID;
					newWall.NeighborRoomID = -1;
					newWall.Setname = w.Setname;
					newWall.Orientation = CalculateOrientation(i * 22.5);
					newWall.EnergyArea = 0;
					newWall.NettoArea = 0;
					newWall.Triangs3D = new ArrayList();
					newWall.UniqueID = CreateUniqueID(newWall);
					newWalls.Add(newWall);
				}

				double[] eps = new double[16]; // per sector the deviation of its item so far
				foreach (RoomAreaItem rItem in w.AreaItems)
				{
					// Example with north 0 and NormalDirection 30: x is FixAngle(240) = 240, the
					// orientation is 120, y is 5.33, so the item goes to sector 5 with deviation
					// 0.33; a y of 15.6 rounds to 16 and wraps to sector 0.
					double x = FixAngle(360 - (rItem.NormalDirection + 90));
					double y = CalculateOrientation(x) / 22.5;
					int itemIndex = (int)Math.Round(y, 0);
					double deviation = Math.Abs(y - itemIndex);

					if (itemIndex > 15)
						itemIndex = itemIndex - 16;

					// Each sector keeps only the item closest to its middle as AreaItems[0], which
					// later serves as reference for openings, while EnergyArea below still adds up
					// every item in the sector.
					if (((Wall)newWalls[itemIndex]).AreaItems.Count == 0 || deviation < eps[itemIndex]) // the item nearest the sector's middle
					{
						((Wall)newWalls[itemIndex]).AreaItems.Clear();
						((Wall)newWalls[itemIndex]).AreaItems.Add(rItem);
						eps[itemIndex] = deviation;
					}

					// The first item to reach an empty sector sets its start point.
					if( ((Wall)newWalls[itemIndex]).EnergyArea == 0)
						((Wall)newWalls[itemIndex]).StartPoint = rItem.Origin;

					((Wall)newWalls[itemIndex]).EnergyArea += rItem.Area;

					
					// Later items are laid side by side in one flat profile: the existing profile
					// is shifted to start at 0, the new one is parsed from the item's XML so
					// shifting it leaves rItem.ADEProfile as it is, then placed to the left or
					// after the right edge and joined by union.
					if (rItem != null && ((Wall)newWalls[itemIndex]).Profile != null)
					{
						ADEProfile wallProfile = ((Wall)newWalls[itemIndex]).Profile;

						wallProfile.CalcExtents();
						wallProfile.Translate(-wallProfile.Left, 0);
						ADEProfile prof = new ADEProfile((rItem.ADEProfile.ToXML(mD.NumberFormat)));
						prof.CalcExtents();

						bool isLeft = prof.Left < 0;
						prof.Translate(-prof.Left, 0);
						if (isLeft)
							prof.Translate(-prof.Right, 0);
						else
							prof.Translate(wallProfile.Right, 0);

						wallProfile = new ClipperPolygon(wallProfile).Union(new ClipperPolygon(prof)).ToADEProfile();
						((Wall)newWalls[itemIndex]).Profile = wallProfile;
					}
					else
					{
						((Wall)newWalls[itemIndex]).Profile = rItem.ADEProfile;
					}

					((Wall)newWalls[itemIndex]).Triangs3D.AddRange(this.Get3dTriangles(rItem.ADEProfile, rItem.VectorA, rItem.VectorB, rItem.Origin));
					((Wall)newWalls[itemIndex]).NormalVector = rItem.VectorA;
				}

				mD.SendDebugMsg("Added " + openings.Count + " Openings to Wall");
				foreach (Opening open in openings)
				{
					mD.SendDebugMsg("Found Opening - Direction=" + open.OrientationString);
					// Openings pick their sector from their orientation with the same rounding and
					// wrap as the items; sectors with no area are skipped.
					int itemIndex = (int)Math.Round(open.Orientation / 22.5);
					if (itemIndex > 15)
						itemIndex = itemIndex - 16;

					if (((Wall)newWalls[itemIndex]).EnergyArea <= 0)
						continue;

					open.UniqueWallID = ((Wall)newWalls[itemIndex]).UniqueID;
					open.Orientation = ((Wall)newWalls[itemIndex]).Orientation;
					((Wall)newWalls[itemIndex]).Profile.CalcExtents();
					open.Profile.CalcExtents();
					double height;
					RoomAreaItem item = (RoomAreaItem) ((Wall)newWalls[itemIndex]).AreaItems[0];

					ADEProfile prof = open.Profile;
			
					// The profile is shifted by half its width and the parapet height before
					// triangulating on the sector's reference item, then shifted again by the
					// difference of the half widths of sector and opening.
					prof.Translate(-(open.Profile.Right - open.Profile.Left) / 2, open.ParapetHeight);
					open.Triangs3D = Get3dTriangles(prof, item.VectorA, item.VectorB, item.Origin);

					height = (((Wall)newWalls[itemIndex]).Profile.Right - ((Wall)newWalls[itemIndex]).Profile.Left) / 2;
					height -= (open.Profile.Right - open.Profile.Left) / 2;

					open.Profile.Translate(height, open.ParapetHeight);
					if (open.PrimType == Primitive.PrimitiveType.Door)
						((Wall)newWalls[itemIndex]).AddDoor(open.CadID);
					else
						((Wall)newWalls[itemIndex]).AddWindow(open.CadID);

					((Wall)newWalls[itemIndex]).NettoArea = ((Wall)newWalls[itemIndex]).NettoArea - open.EnergyArea;
					enBuilding.AddOpening(open);
				}

				// Only sectors that received area become walls; their length and height come from
				// the extents of the joined profile.
				foreach (Wall newWall in newWalls)
				{
					if (newWall.EnergyArea <= 0)
						continue;

					ADEProfile prof;
					prof = newWall.Profile;
					prof.CalcExtents();
					newWall.Length = Math.Abs(prof.Right - prof.Left);
					newWall.Height = Math.Abs(prof.Top - prof.Bottom);
					newWall.NettoArea = newWall.EnergyArea - newWall.NettoArea;
					newWall.ClipperPolygon = new ClipperPolygon(prof);

					enBuilding.AddWall(newWall);
				}
			}
		}

		/// <summary>
		/// Looks for the one CAD wall under a surface: first walls whose direction is within 0.5 of
		/// the surface normal turned by 90 and that touch or contain its origin, then walls in the
		/// opposite direction that contain it; ties are broken by how many wall profile points lie
		/// in or on the room outline.
		/// </summary>
		private Wall GetCorrespondingWall(RoomBook room, RoomAreaItem rItem, Building building, ArrayList walls)
		{
			Wall ret = null;

			Point3D testP = rItem.Origin;

			double normal1, normal2;
			normal1 = FixAngle(rItem.NormalDirection + 90);
			normal2 = FixAngle(normal1 + 180);

			mD.SendDebugMsg("Checking for Point: " + rItem.Origin.ToString() + " - Norm1: " + normal1 + " - Norm2: " + normal2);

			ArrayList temp = new ArrayList();
			foreach (Wall w in walls)
			{
				mD.SendDebugMsg("Comparing Norm1 to: " + w.Direction + " WallID=" + w.CadID);
				if (Math.Abs(w.Direction - normal1) < 0.5)
					if (mGeo.IsSamePoint2D(w.StartPoint, testP, 10) || mGeo.IsSamePoint2D(w.EndPoint, testP, 10)) // Point on wall
					{
						mD.SendDebugMsg("Found Wall: " + w.CadID + " - Direction: " + w.Direction);
						temp.Add(w);
					}
					else if (w.ClipperPolygon.IsInside(new ClipperPolygon(testP.X, testP.Y)))
					{
						mD.SendDebugMsg("Found Wall: " + w.CadID + " - Direction: " + w.Direction);
						temp.Add(w);
					}
			}

			if (temp.Count == 0)
			{
				foreach (Wall w in walls)
				{
					mD.SendDebugMsg("Comparing Norm2 to: " + w.Direction);
					if (Math.Abs(w.Direction - normal2) < 0.5)
						if (w.ClipperPolygon.IsInside(new ClipperPolygon(testP.X, testP.Y)))
						{
							mD.SendDebugMsg("Found Wall: " + w.CadID + " - Direction: " + w.Direction);
							temp.Add(w);
						}
				}
			}

			// Walls with the highest count are kept, so a tie still leaves several and the method
			// returns null; null also comes back when nothing matched.
			if (temp.Count > 1)
			{
				mD.SendDebugMsg("More then one wall found!");

				IEnumerator wallEnum = temp.GetEnumerator();
				GraphicsPath roomPath = ((Primitive)room).Profile.ToGraphicsPath();

				int i = 0;
				int[] counters = new int[temp.Count];
				while (wallEnum.MoveNext())
				{
					counters[i] = 0;
					Wall w = (Wall) wallEnum.Current;
					GraphicsPath wPath = w.Profile.ToGraphicsPath();
					foreach (PointF p in wPath.PathPoints)
					{
						if (roomPath.IsVisible(p) || roomPath.IsOutlineVisible(p, new Pen(Color.Black, 1)))
							counters[i] += 1;
					}
					i++;
				}

				wallEnum.Reset();
				i = 0;
				int maxI = 0;
				ArrayList ret2 = new ArrayList();
				while (wallEnum.MoveNext())
				{
					if (counters[i] == maxI)
						ret2.Add((Wall)wallEnum.Current);
					if (counters[i] > maxI)
					{
						maxI = counters[i];
						ret2.Clear();
						ret2.Add((Wall)wallEnum.Current);
					}
					i++;
				}
				temp = ret2;
			}
			if (temp.Count == 0)
				mD.SendDebugMsg("No Wall found");
			if (temp.Count == 1)
				return (Wall)temp[0];

			return ret;
		}

		/// <summary>
		/// Cuts one vertical surface into wall pieces along its base line: overlapping CAD walls
		/// give pieces that keep their data, and the gaps between them are filled with empty walls
		/// so the pieces together cover the base length.
		/// </summary>
		private List<Wall> GetWallsOnAreaItem(RoomBook room, RoomAreaItem rItem, Building building, ArrayList walls)
		{
			List<Wall> ret = new List<Wall>();


			double normal1, normal2;
			normal1 = FixAngle(rItem.NormalDirection + 90);
			normal2 = FixAngle(normal1 + 180);

			ArrayList temp = new ArrayList();
			for (int i = walls.Count - 1; i >= 0; i--)
			{
				double dir = ((Wall) walls[i]).Direction;
				// Walls are accepted in either direction along the surface, within 0.5 degrees of
				// the surface normal turned by plus or minus 90.
				if (Math.Abs(dir - normal1) < 0.5 || Math.Abs(dir - normal2) < 0.5)
				{
					temp.Add(walls[i]);
				}
			}

			List<WallPart> parts = new List<WallPart>();
			foreach (Wall w in temp)
			{
				ClipperPolygon poly = w.ClipperPolygon.Intersect(rItem.BasePolygon2D);
				if (poly.PolyCount <= 0)
					continue;

				double l = poly.GetLongestPart();
				// Overlaps shorter than 6 are ignored.
				if (l < 6)
					continue;

				// The start position is the smallest distance from the surface start to the first
				// points of the overlap's first loop; points 2 and 3 are tried too, and a missing
				// point just leaves the minimum unchanged.
				double startPos = Math.Min(mGeo.LengthOfLine(rItem.StartPoint2D, new Point3D(poly.GetPoint(0, 0).X, poly.GetPoint(0, 0).Y, 0)), 
				                           mGeo.LengthOfLine(rItem.StartPoint2D, new Point3D(poly.GetPoint(0, 1).X, poly.GetPoint(0, 1).Y, 0)));
				try { startPos = Math.Min(startPos, mGeo.LengthOfLine(rItem.StartPoint2D, new Point3D(poly.GetPoint(0, 2).X, poly.GetPoint(0, 2).Y, 0))); } catch { }
				try { startPos = Math.Min(startPos, mGeo.LengthOfLine(rItem.StartPoint2D, new Point3D(poly.GetPoint(0, 3).X, poly.GetPoint(0, 3).Y, 0))); } catch { }

				WallPart part = new WallPart();
				part.cadWall = w;
				part.length = l;
				part.polygon = poly;
				part.startPosition = startPos;
				parts.Add(part);
				// Stops collecting once one overlap covers the whole base length within the
				// tolerance.
				if (Math.Abs(l - rItem.Length2DBase) < mSignificantDecimals)
					break;
			}

			// Sorting uses WallPart's own ordering before the walk below.
			parts.Sort();
			double stP = 0;
			List<WallPart> parts2 = new List<WallPart>();
			// A part starting within 5 of the cursor is snapped to it; otherwise an empty wall
			// fills the gap first. With base 12 and parts at 0 length 3 and at 8 length 4 this
			// gives wall A 0 to 3, an empty wall 3 to 8 and wall B 8 to 12.
			foreach (WallPart part in parts)
			{
				bool hasParts = false;
				WallPart newPart = new WallPart();
				if (Math.Abs(part.startPosition - stP) < 5)
				{
					newPart.cadWall = part.cadWall;
					newPart.startPosition = stP;
					newPart.length = part.length;
				}
				else
				{
					newPart.cadWall = this.GetNewEmptyWall(room, rItem);
					newPart.startPosition = stP;
					newPart.length = part.startPosition - newPart.startPosition;
					hasParts = true;
				}
				parts2.Add(newPart);
				stP += newPart.length;

				if (hasParts)
				{
					parts2.Add(part);
					stP += part.length;
				}
			}

			// Any remainder beyond the last part longer than 0.1 is covered by one more empty
			// wall.
			if (Math.Abs(stP - rItem.Length2DBase) > mSignificantDecimals)
			{
				WallPart p2 = new WallPart();
				p2.cadWall = this.GetNewEmptyWall(room, rItem);
				p2.startPosition = stP;
				p2.length = rItem.Length2DBase - stP;
				if (p2.length > mSignificantDecimals)
					parts2.Add(p2);
			}

			foreach (WallPart part in parts2)
			{
				Wall wall = part.cadWall;
				double width = part.length;


				double height = -10000;
				double depth = ((Primitive)room).Height * 10;

				double start = part.startPosition;

				// Each piece is the surface polygon cropped to a rectangle from the piece's start
				// to its end, with vertical bounds of -10000 and ten times the room height.
				double left = rItem.ClipperPolygon.Extents.left + start;
				double right = left + width;

				ClipperPolygon crop = new ClipperPolygon(left, right, depth, height);

				ClipperPolygon cPoly = rItem.ClipperPolygon.Intersect(crop);
				// Decrements the item's base length by each piece's width, so this call uses up
				// rItem.Length2DBase.
				rItem.Length2DBase -= width;

				// Each piece is a clone of its part's wall, given the surface's position and
				// vectors; the door and window lists come from the source wall so AddOpenings can
				// match them.
				Wall newWall = (Wall) wall.Clone();
				newWall.Length = width;
				newWall.Inclination = 90;
				newWall.Profile = cPoly.ToADEProfile();
				newWall.ClipperPolygon = cPoly;
				newWall.EndPoint = rItem.EndPoint2D;
				newWall.StartPoint = rItem.StartPoint2D;
				newWall.RoomID = room.CadID;

				newWall.EnergyArea = cPoly.Area;
				newWall.Orientation = CalculateOrientation(rItem.NormalDirection);
				newWall.ReferencePoint = rItem.Origin;
				newWall.NormalVector = rItem.VectorA;
				newWall.TransformVector = rItem.VectorB;
				newWall.Height = newWall.EnergyArea / newWall.Length;
				newWall.Doors = wall.Doors;
				newWall.Windows = wall.Windows;

				newWall.Triangs3D = this.Get3dTriangles(newWall);
				// Created last, once room ID, orientation and reference point are set.
				newWall.UniqueID = CreateUniqueID(newWall);

				ret.Add(newWall);
			}
			return ret;
		}

		/// <summary>
		/// NeighborRoomID -1 marks the wall as outer, which CreateUniqueID writes as "Out".
		/// </summary>
		private Wall GetNewEmptyWall(RoomBook room, RoomAreaItem rItem)
		{
			Wall newWall = new Wall();

			newWall.RoomID = room.CadID;
			newWall.NeighborRoomID = -1;
			newWall.Setname = "Kein Set";

			return newWall;
		}

		/// <summary>
		/// Returns the wall's area minus every door and window that FixOpeningProfile places on it,
		/// for example 10 minus a 2 door and a 1.5 window gives 6.5; each placed opening gets the
		/// wall's ID and orientation and is added to enBuilding.
		/// </summary>
		private double AddOpenings(ref Wall wall, Building alBuilding, ref Building enBuilding, RoomAreaItem rItem, RoomBook room)
		{
			double area = wall.EnergyArea;

			foreach (int id in wall.Doors)
			{
				Opening op = (Opening)alBuilding.GetPrimitiveByCadID(id);
				Opening op1 = (Opening)enBuilding.GetPrimitiveByCadID(id);

				// Doors already present in the energy building are skipped so a door shared by two
				// rooms is counted once; windows have no such check here.
				if (op1 != null)
					continue;

				if ( ! FixOpeningProfile(alBuilding, wall, ref op))
					continue;

				area -= op.EnergyArea;
				op.UniqueWallID = wall.UniqueID;
				op.Orientation = wall.Orientation;
				enBuilding.AddOpening(op);
			}

			foreach (int id in wall.Windows)
			{
				Opening op = (Opening)alBuilding.GetPrimitiveByCadID(id);

				if ( ! FixOpeningProfile(alBuilding, wall, ref op))
					continue;

				area -= op.EnergyArea;
				op.UniqueWallID = wall.UniqueID;
				op.Orientation = wall.Orientation;
				enBuilding.AddOpening(op);
			}
                                                          
			return area;
		}

		/// <summary>
		/// Decides whether an opening sits on this wall piece and, if so, moves its profile into
		/// the wall's frame; it overwrites the opening's vectors and reference point even when it
		/// returns false.
		/// </summary>
		private bool FixOpeningProfile(Building alBuilding, Wall wall, ref Opening open)
		{
			double elev = alBuilding.GetFloorByIndex(open.Floor).Elevation;
			Point3D hs0 = open.HotSpot0;
			Point3D hs1 = open.HotSpot1;
			// hs0 and hs1 are copies, so lifting them to floor elevation plus parapet height
			// leaves the opening's hot spots unchanged.
			hs0.Z = hs1.Z = elev + open.ParapetHeight;

			double slope1 = mGeo.DirectionOfVector(wall.NormalVector);

			double slope2 = mGeo.DirectionOfLine(hs0, hs1);
			double slopeDiff = FixAngle(slope1 - slope2);
			if (slopeDiff < 0 || slopeDiff > 180)
				open.ReferencePoint = hs0;
			else
				open.ReferencePoint = hs1;

			ADEProfile prof;
			prof = open.Profile;
			open.TransformVector = wall.TransformVector;
			open.NormalVector = wall.NormalVector;
			prof = prof.GetFrontalProfile(open.NormalVector, open.TransformVector, open.ReferencePoint, 90);

			ADEProfile wallProf = wall.Profile.GetFrontalProfile(wall.NormalVector, wall.TransformVector, wall.ReferencePoint, 90);
			ClipperPolygon intPoly = new ClipperPolygon(wallProf).Intersect(new ClipperPolygon(prof));
			// An opening with less than half its area inside the wall's front view is left for
			// another wall.
			if (intPoly.Area < open.EnergyArea / 2)
				return false;

			prof = prof.GetRealProfileFromFrontal(open.NormalVector, open.TransformVector, wall.ReferencePoint, -90);
			open.Profile = prof;
			open.ClipperPolygon = new ClipperPolygon(prof);

			// Triangles are placed at the wall's reference point shifted by the normal in X and Y
			// only.
			open.Triangs3D = this.Get3dTriangles(prof, wall.NormalVector, wall.TransformVector, new Point3D(wall.ReferencePoint.X + wall.NormalVector.X, wall.ReferencePoint.Y + wall.NormalVector.Y, wall.ReferencePoint.Z));
			
			return true;
		}
		#endregion

		#region Math...
		/// <summary>
		/// Turns a direction into a compass bearing relative to the project's north and wraps it
		/// into 0 to under 360: north 10 and direction 100 give -90, then 270.
		/// </summary>
		private double CalculateOrientation(double normalDir)
		{
			double ret = mARCHlineProject.NorthDirection - normalDir;
			for (; ret < 0; ret += 360);
			for (; ret >= 360; ret -= 360);
			return ret;
		}

		/// <summary>
		/// Wraps into 0 to 360 and turns values within 0.1 of 360 into 0: 725 gives 5, -30 gives
		/// 330, 359.95 and 360 give 0.
		/// </summary>
		private double FixAngle(double angle)
		{
			for (; angle > 360; angle -= 360);
			for (; angle < 0; angle += 360);

			if (Math.Abs(angle - 360) < mSignificantDecimals)
				angle = 0;

			return angle;
		}

		private double DegreeToRadian(double angle)
		{
			return System.Math.PI * angle / 180.0f;
		}

		private double RadianToDegree(double angle)
		{
			return angle * (180.0f / System.Math.PI);
		}
		#endregion

		/// <summary>
		/// Joins room ID, primitive type, CadID, neighbour ("Out" for -1), orientation text and
		/// reference point with "-" and passes the text to mD.GetMD5Hash; the ID does not follow
		/// later changes to these fields, so callers set them first.
		/// </summary>
		private string CreateUniqueID(Primitive prim)
		{
			string s = "";
			s += prim.RoomID;
			s += "-";
			s += prim.PrimType;
			s += "-";
			s += prim.CadID;
			s += "-";
			if (prim.NeighborRoomID == -1)
				s += "Out";
			else
				s += prim.NeighborRoomID;
			s += "-";
			s += prim.OrientationString;
			s += "-";
			s += prim.ReferencePoint;

			return mD.GetMD5Hash(s);
		}
	}
}
