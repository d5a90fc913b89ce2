using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing.Drawing2D;
using System.Windows.Media.Media3D;
using Clipper;

namespace GeometryDB
{
    /// <summary>
    /// Geometry work on the areas of a GeometryDataSet after an import or the building assistant:
    /// faces shared by two rooms, areas of several parts, slabs to the outside air.
    /// A face's polygon lies in its own plane: point (x, y) is ReferencePoint + x * TransfromVector + y * (NormalVector x TransfromVector).
    /// </summary>
    public class GeometryDB
    {
        private const double SignificantDecimals = 0.1; // below this two values count as equal
        private const int InnerWallType = 8;
        private const int WallType = 1;
        private const int SlabType = 2;
        private const int FloorType = 3;
        private const int RoofType = 4;

        private GeometryDataSet _data;
        private NorriRio.Globals _globals;

        public GeometryDB(GeometryDataSet data, NorriRio.Globals globals)
        {
            _data = data;
            _globals = globals;
        }

        /// <summary>
        /// An area with its plane
        /// </summary>
        private class Face
        {
            public GeometryDataSet.AreasRow Row;
            public Vector3D Normal;
            public Vector3D Transform;
            public Vector3D Up;
            public Point3D Reference;
            public Point3D Start;

            public static Face Create(GeometryDataSet.AreasRow row)
            {
                GeometryDataSet.GeoPropertiesRow geo = row.GeoPropertiesRow;
                if (geo == null || geo.IsNull("Polygon") || geo.IsNull("NormalVector") || geo.IsTransfromVectorNull() || geo.IsNull("ReferencePoint"))
                    return null;
                Face face = new Face();
                face.Row = row;
                face.Normal = Vector3D.Parse(geo.NormalVector);
                face.Transform = Vector3D.Parse(geo.TransfromVector);
                face.Up = Vector3D.CrossProduct(face.Normal, face.Transform);
                face.Reference = Point3D.Parse(geo.ReferencePoint);
                face.Start = geo.IsNull("StartPoint") ? face.Reference : Point3D.Parse(geo.StartPoint);
                return face;
            }

            public ClipperPolygon Polygon
            {
                get { return new ClipperPolygon(Row.GeoPropertiesRow.Polygon); }
            }

            /// <summary>
            /// The polygon of another face in the plane of this one
            /// </summary>
            public ClipperPolygon PolygonOf(Face other)
            {
                ClipperPolygon source = other.Polygon;
                List<List<IntPoint>> result = new List<List<IntPoint>>();
                foreach (List<IntPoint> loop in source.PolyPoly)
                {
                    List<IntPoint> points = new List<IntPoint>();
                    foreach (IntPoint p in loop)
                    {
                        double x = (double)p.X / source.Resolution;
                        double y = (double)p.Y / source.Resolution;
                        Vector3D d = new Vector3D(
                            other.Reference.X + x * other.Transform.X + y * other.Up.X - Reference.X,
                            other.Reference.Y + x * other.Transform.Y + y * other.Up.Y - Reference.Y,
                            other.Reference.Z + x * other.Transform.Z + y * other.Up.Z - Reference.Z);
                        points.Add(source.IntPointFromDouble(Dot(d, Transform) / Dot(Transform, Transform), Dot(d, Up) / Dot(Up, Up)));
                    }
                    result.Add(points);
                }
                return new ClipperPolygon(result);
            }
        }

        private static double Dot(Vector3D a, Vector3D b)
        {
            return a.X * b.X + a.Y * b.Y + a.Z * b.Z;
        }

        private static double SlopeDegree(double dx, double dy)
        {
            double slope = Math.Atan2(dy, dx) * 180.0 / Math.PI;
            return slope < 0 ? slope + 360 : slope;
        }

        /// <summary>
        /// Finds the faces two rooms share (mode 1: walls on one line, mode 2: slabs at one height) and joins them:
        /// the covered part of each face gets the other room as neighbour, the rest stays a face to the outside.
        /// </summary>
        public void ManageConnections(int mode)
        {
            List<Face> faces = new List<Face>();
            foreach (GeometryDataSet.AreasRow row in _data.Areas)
            {
                bool wanted = mode == 1 ? row.AreaTypeID == WallType : (row.AreaTypeID == SlabType || row.AreaTypeID == FloorType);
                if (!wanted || row.NeighborRoomID >= 0)
                    continue;
                Face face = Face.Create(row);
                if (face != null)
                    faces.Add(face);
            }

            foreach (Face face1 in faces)
            {
                if (face1.Row.NeighborRoomID >= 0)
                    continue; // already joined
                Vector3D n1 = face1.Normal;
                n1.Negate();
                n1.Normalize();
                double w1Slope = SlopeDegree(n1.Y, -n1.X);

                foreach (Face face2 in faces)
                {
                    if (face1.Row.NeighborRoomID >= 0)
                        break;
                    if (face2.Row.NeighborRoomID >= 0 || face2.Row.RoomBookID == face1.Row.RoomBookID)
                        continue;
                    Vector3D n2 = face2.Normal;
                    n2.Normalize();
                    if (Math.Abs(n1.X - n2.X) > SignificantDecimals || Math.Abs(n1.Y - n2.Y) > SignificantDecimals)
                        continue;

                    if (mode == 1)
                    {
                        double dx = face2.Start.X - face1.Start.X;
                        double dy = face2.Start.Y - face1.Start.Y;
                        bool samePoint = Math.Abs(dx) <= SignificantDecimals && Math.Abs(dy) <= SignificantDecimals;
                        double slopeDiff = Math.Abs(SlopeDegree(dx, dy) - w1Slope) % 180;
                        if (!samePoint && Math.Min(slopeDiff, 180 - slopeDiff) > SignificantDecimals)
                            continue; // face2 is not on the line of face1
                    }
                    else if (Math.Abs(face1.Reference.Z - face2.Reference.Z) > SignificantDecimals)
                        continue;

                    ClipperPolygon p1 = face1.Polygon;
                    ClipperPolygon p2 = face1.PolygonOf(face2);
                    ClipperPolygon is1 = p1.Intersect(p2);
                    double iArea = is1.PolyCount > 0 ? is1.Area : 0;
                    if (Math.Abs(iArea) <= SignificantDecimals)
                        continue;

                    string pairUid = _globals.GetMD5Hash(face1.Row.UniqueID + "-" + face2.Row.UniqueID);
                    ClipperPolygon q2 = face2.Polygon;
                    ClipperPolygon q1 = face2.PolygonOf(face1);
                    JoinPart(face1, p1.Difference(p2), is1, face2.Row.RoomBookID, pairUid);
                    JoinPart(face2, q2.Difference(q1), q2.Intersect(q1), face1.Row.RoomBookID, pairUid);
                }
            }
        }

        /// <summary>
        /// Gives the covered part of a face the neighbour room: the whole face when nothing remains, else a new area
        /// </summary>
        private void JoinPart(Face face, ClipperPolygon rest, ClipperPolygon covered, int neighborRoomId, string pairUid)
        {
            GeometryDataSet.AreasRow part = face.Row;
            if (rest.PolyCount > 0 && rest.Area > SignificantDecimals)
            {
                SetGeometry(face, face.Row, rest);
                part = CloneAreaRow(face.Row);
                SetGeometry(face, part, covered);
                part.NettoArea = part.BruttoArea;
                MoveOpenings(face, face.Row, rest, part);
            }
            part.NeighborRoomID = neighborRoomId;
            part.UniqueID = pairUid;
            if (part.AreaTypeID == WallType)
            {
                part.AreaTypeID = InnerWallType;
                part.SetID = _data.AddSet(NameOrSetName(part), InnerWallType);
            }
        }

        /// <summary>
        /// Splits each area made of several separate parts into one area per part
        /// </summary>
        public void SplitMultipleAreas()
        {
            List<GeometryDataSet.AreasRow> rows = new List<GeometryDataSet.AreasRow>();
            foreach (GeometryDataSet.AreasRow row in _data.Areas)
                rows.Add(row);
            foreach (GeometryDataSet.AreasRow row in rows)
            {
                Face face = Face.Create(row);
                if (face == null)
                    continue;
                List<ClipperPolygon> parts = face.Polygon.SplitMultiplePolygons(false);
                if (parts == null || parts.Count < 2)
                    continue;
                SetGeometry(face, row, parts[0]);
                for (int i = 1; i < parts.Count; i++)
                {
                    GeometryDataSet.AreasRow part = CloneAreaRow(row);
                    SetGeometry(face, part, parts[i]);
                    part.NettoArea = part.BruttoArea;
                    part.UniqueID = row.UniqueID + "-" + i;
                    MoveOpenings(face, row, parts[0], part);
                }
            }
        }

        /// <summary>
        /// Upper slabs without a room above lie under the outside air: they become roof planes
        /// </summary>
        public void ChangeSlabsToRoofs()
        {
            foreach (GeometryDataSet.AreasRow row in _data.Areas)
            {
                if (row.AreaTypeID != SlabType || row.NeighborRoomID >= 0)
                    continue;
                row.AreaTypeID = RoofType;
                row.SetID = _data.AddSet(NameOrSetName(row), RoofType);
            }
        }

        /// <summary>
        /// The area's name, else the name of its set (the building assistant's areas have none)
        /// </summary>
        private string NameOrSetName(GeometryDataSet.AreasRow row)
        {
            DataRow set = _data.Sets.Rows.Find(row.SetID);
            return !row.IsNull("Name") ? row.Name : set != null ? (string)set["Name"] : "";
        }

        /// <summary>
        /// The opening in the plane of its area, with the area's outline unless onlyOpening
        /// </summary>
        public GraphicsPath GetOpeningGraphicsPath(GeometryDataSet.OpeningsRow opening, bool onlyOpening)
        {
            GraphicsPath path = new GraphicsPath();
            if (!onlyOpening && opening.AreasRow != null)
                path.AddPath(new ClipperPolygon(opening.AreasRow.GeoPropertiesRow.Polygon).ToGraphicsPath(), false);
            path.AddPath(new ClipperPolygon(opening.GeoPropertiesRow.Polygon).ToGraphicsPath(), false);
            return path;
        }

        /// <summary>
        /// A copy of the opening and of its geometry, added to the data
        /// </summary>
        public GeometryDataSet.OpeningsRow CloneOpenRow(GeometryDataSet.OpeningsRow source)
        {
            GeometryDataSet.OpeningsRow copy = _data.Openings.NewOpeningsRow();
            CopyValues(source, copy);
            copy.GeoPropertyID = CloneGeoPropertiesRow(source.GeoPropertiesRow).GeoPropertyID;
            _data.Openings.AddOpeningsRow(copy);
            return copy;
        }

        /// <summary>
        /// A hash that names the area by room, type, CAD id, neighbour, orientation and position
        /// </summary>
        public string CreateUniqueID(GeometryDataSet.AreasRow area)
        {
            GeometryDataSet.GeoPropertiesRow geo = (GeometryDataSet.GeoPropertiesRow)_data.GeoProperties.Rows.Find(area.GeoPropertyID);
            string s = area.RoomBookID + "-" + area.AreaTypeID + "-" + area.CadID + "-" +
                (area.NeighborRoomID < 0 ? "Out" : area.NeighborRoomID.ToString()) + "-" +
                area.OrientationString + "-" + (geo == null || geo.IsNull("ReferencePoint") ? "" : geo.ReferencePoint);
            return _globals.GetMD5Hash(s);
        }

        #region rows and geometry
        private static void CopyValues(DataRow source, DataRow target)
        {
            foreach (DataColumn column in source.Table.Columns)
                if (Array.IndexOf(source.Table.PrimaryKey, column) < 0)
                    target[column.ColumnName] = source[column];
        }

        private GeometryDataSet.GeoPropertiesRow CloneGeoPropertiesRow(GeometryDataSet.GeoPropertiesRow source)
        {
            GeometryDataSet.GeoPropertiesRow copy = _data.GeoProperties.NewGeoPropertiesRow();
            CopyValues(source, copy);
            _data.GeoProperties.AddGeoPropertiesRow(copy);
            return copy;
        }

        private GeometryDataSet.AreasRow CloneAreaRow(GeometryDataSet.AreasRow source)
        {
            GeometryDataSet.AreasRow copy = _data.Areas.NewAreasRow();
            CopyValues(source, copy);
            copy.GeoPropertyID = CloneGeoPropertiesRow(source.GeoPropertiesRow).GeoPropertyID;
            _data.Areas.AddAreasRow(copy);
            return copy;
        }

        /// <summary>
        /// Gives the area a new outline in the face's plane and updates area, length, height and triangles
        /// </summary>
        private void SetGeometry(Face face, GeometryDataSet.AreasRow row, ClipperPolygon polygon)
        {
            GeometryDataSet.GeoPropertiesRow geo = row.GeoPropertiesRow;
            double deduction = row.IsNull("BruttoArea") || row.IsNull("NettoArea") ? 0 : row.BruttoArea - row.NettoArea;
            geo.Polygon = polygon.ToXML();
            if (!geo.IsNull("Profile"))
                geo.Profile = polygon.ToADEProfile().ToXML(_globals.NumberFormat, _globals.AppSettings.ALReader_CalculateTriRects);
            row.BruttoArea = polygon.Area;
            row.NettoArea = Math.Max(0, row.BruttoArea - deduction);
            row.Length = polygon.GetLongestPart();
            if (row.Length > SignificantDecimals)
            {
                row.Height = row.BruttoArea / row.Length;
                geo.Triangs3D = _data.SerializeArrayList(polygon.Triangulate(face.Normal, face.Transform, face.Reference));
            }
            else
            {
                _globals.SendDebugMsg("Profile Error on updating Properties");
            }
        }

        /// <summary>
        /// Openings of the area stay where more than half of them lies, else they go to the new part they touch
        /// </summary>
        private void MoveOpenings(Face face, GeometryDataSet.AreasRow row, ClipperPolygon rest, GeometryDataSet.AreasRow part)
        {
            ClipperPolygon partPolygon = new ClipperPolygon(part.GeoPropertiesRow.Polygon);
            foreach (GeometryDataSet.OpeningsRow opening in row.GetChildRows("Areas_Openings"))
            {
                ClipperPolygon openingPolygon = new ClipperPolygon(opening.GeoPropertiesRow.Polygon);
                if (rest.Intersect(openingPolygon).Area > openingPolygon.Area / 2)
                    continue;
                if (partPolygon.Intersect(openingPolygon).PolyCount > 0)
                {
                    opening.AreaID = part.AreaID;
                    part.NettoArea = Math.Max(0, part.NettoArea - opening.BruttoArea);
                    row.NettoArea = Math.Min(row.BruttoArea, row.NettoArea + opening.BruttoArea);
                }
            }
        }
        #endregion
    }
}
