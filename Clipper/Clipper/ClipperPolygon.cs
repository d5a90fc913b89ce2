/*
 * Wraps a set of polygon rings stored as integer points scaled by a fixed factor of 100, so the
 * Clipper library can run boolean and offset operations on them in integer arithmetic. Rings come
 * in from ADE profiles, rectangles, points, segments or two XML layouts. They go out as ADE
 * profiles, Poly2Tri polygons, 3D triangles, GraphicsPath figures or XML. Every conversion
 * multiplies or divides by _resolution, so _polyPoly always holds scaled integers while public
 * double parameters and results are in plain units. Several methods sort rings into outers and
 * holes by winding: the first ring's winding marks an outer, and each later ring wound the other
 * way is attached to the nearest preceding outer. Translate, Mirror and Rotate change point
 * objects in place, which also affects any other instance holding the same ring lists.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Clipper;
using Poly2Tri;
using ADEWrapper;
using System.Windows.Media.Media3D;
using System.Drawing.Drawing2D;
using System.Drawing;
using System.Xml;
using System.Xml.XPath;

namespace Clipper
{
    /// <summary>
    /// Each inner list is one closed ring; the closing edge from the last point back to the first
    /// is implied and is never stored as an extra point.
    /// </summary>
    public class ClipperPolygon
    {
        //private members
        private List<List<IntPoint>> _polyPoly;
        /// <summary>
        /// Scale between plain units and stored integers: a value of 1.25 is stored as 125, so
        /// positions keep two decimals of precision.
        /// </summary>
        private int _resolution = 100;
        /// <summary>
        /// Half the side of the square built around a point, and the full width of the strip built
        /// along a segment, in stored integers, so 10 means 0.1 units.
        /// </summary>
        private int _width = 10;
        /// <summary>
        /// Cached area sum in stored units squared; zero means it has not been computed yet.
        /// </summary>
        private double _area;
        /// <summary>
        /// Set when Extents is read, and shifted by Translate after that.
        /// </summary>
        private IntRect _extents;
        /// <summary>
        /// Used only by CreateMeasuresPath, which creates it when the constructor that ran did not.
        /// </summary>
        private GeoHelperTools _geoHelper;

        //kinds of arc primitives in the profile xml
        private const int ArcKind = 5;
        /// <summary>
        /// A Kind of -5 marks the same arc walked the other way, so FromALXML swaps its start and
        /// end angles.
        /// </summary>
        private const int ReversedArcKind = -5;

        //public get accessors
        public int Resolution { get { return _resolution; } }
        /// <summary>
        /// Returns the live list, so a caller that changes it changes this polygon.
        /// </summary>
        public List<List<IntPoint>> PolyPoly { get { return _polyPoly; } }

        //public members
        public ClipperPolygon()
        {
            // Leaves _geoHelper null; Clone and the transform methods build their results through
            // this constructor.
            _polyPoly = new List<List<IntPoint>>();
        }

        public ClipperPolygon(List<List<IntPoint>> poly)
        {
            // Keeps the caller's list itself rather than a copy, so the new instance and the
            // caller share rings; the boolean operations and CreateOffset pass their fresh
            // solution lists in here.
            _polyPoly = poly;
            _geoHelper = new GeoHelperTools();
        }

        public ClipperPolygon(List<IntPoint> poly)
        {
            _polyPoly = new List<List<IntPoint>>();
            // The ring list is wrapped, not copied; SplitMultiplePolygons later appends hole rings
            // next to it.
            _polyPoly.Add(poly);
            _geoHelper = new GeoHelperTools();
        }

        public ClipperPolygon(double l, double r, double t, double b)
        {
            // Edges are scaled and rounded to the nearest integer; for l=0, r=2, t=1, b=0 the ring
            // is (200,0), (200,100), (0,100), (0,0).
            long left = Convert.ToInt64(l * _resolution);
            long right = Convert.ToInt64(r * _resolution);
            long top = Convert.ToInt64(t * _resolution);
            long bottom = Convert.ToInt64(b * _resolution);
            _polyPoly = new List<List<IntPoint>>();
            List<IntPoint> poly = new List<IntPoint>();
            poly.Add(new IntPoint(right, bottom));
            poly.Add(new IntPoint(right, top));
            poly.Add(new IntPoint(left, top));
            poly.Add(new IntPoint(left, bottom));
            _polyPoly.Add(poly);
            _geoHelper = new GeoHelperTools();
        }

        public ClipperPolygon(ADEWrapper.ADEProfile prof)
        {
            _geoHelper = new GeoHelperTools();
            // Non-line primitives are turned into lines first, because the loop below throws on
            // anything that is not a line; 360 is passed through to ToLines unchanged.
            ADEProfile origprof = prof.ToLines(360);            
            _polyPoly = new List<List<IntPoint>>();
            int startIndex = 0;
            // Prims is one flat list, and PrimsPerLoop gives how many of its entries belong to
            // each loop in turn; startIndex walks forward by those counts.
            for (int i=0;i<origprof.LoopCount;i++)
            {
                List<IntPoint> poly = new List<IntPoint>();
                for (int j = startIndex; j < startIndex + (int)origprof.PrimsPerLoop[i]; j++)
                {
                    ADEVirPrim prim = (ADEVirPrim)origprof.Prims[j];
                    if (prim.PrimType != ADEVirPrimType.ADELine)
                    {
                        throw new Exception("only lines are implemented");
                    }
                    // Only each line's start point is kept: the next line starts where this one
                    // ends, and the ring's closing edge is implied.
                    poly.Add(ADEPointToIntPoint(prim.p1));
                }
                startIndex = startIndex + (int)origprof.PrimsPerLoop[i];
                _polyPoly.Add(poly);
            }
        }

        public ClipperPolygon(double xx, double yy)
        {
            _geoHelper = new GeoHelperTools();
            _polyPoly = new List<List<IntPoint>>();
            List<IntPoint> poly = new List<IntPoint>();
            // The center is scaled first, then a square with half side _width is built around it
            // in stored integers; for (1, 2) the corners are (90,190), (90,210), (110,210),
            // (110,190), a square 0.2 units across.
            IntPoint p = ADEPointToIntPoint(new ADEPoint(xx, yy));
            long x = p.X;
            long y = p.Y;
            poly.Add(new IntPoint(x-_width, y-_width));
            poly.Add(new IntPoint(x-_width, y+_width));
            poly.Add(new IntPoint(x+_width, y+_width));
            poly.Add(new IntPoint(x+_width, y-_width));
            _polyPoly.Add(poly);
        }

        public ClipperPolygon(double x1, double y1, double x2, double y2, double vx, double vy)
        {
            _geoHelper = new GeoHelperTools();
            _polyPoly = new List<List<IntPoint>>();
            List<IntPoint> poly = new List<IntPoint>();
            // Builds a strip of total width _width around the segment: each end is pushed half the
            // width along (vx, vy) to both sides. The offset grows with the vector's length, so
            // the width is exact only for a unit vector; for p1=(0,0), p2=(1,0) and v=(0,1) the
            // corners are (0,5), (0,-5), (100,-5), (100,5).
            IntPoint p1 = ADEPointToIntPoint(new ADEPoint(x1, y1));
            IntPoint p2 = ADEPointToIntPoint(new ADEPoint(x2, y2));
            poly.Add(new IntPoint(Convert.ToInt64(p1.X + vx * _width / 2), Convert.ToInt64(p1.Y + vy * _width / 2)));
            poly.Add(new IntPoint(Convert.ToInt64(p1.X - vx * _width / 2), Convert.ToInt64(p1.Y - vy * _width / 2)));
            poly.Add(new IntPoint(Convert.ToInt64(p2.X - vx * _width / 2), Convert.ToInt64(p2.Y - vy * _width / 2)));
            poly.Add(new IntPoint(Convert.ToInt64(p2.X + vx * _width / 2), Convert.ToInt64(p2.Y + vy * _width / 2)));
            _polyPoly.Add(poly);
        }

        public ClipperPolygon(GraphicsPath path)
        {
            _geoHelper = new GeoHelperTools();
            foreach (PointF p in path.PathPoints)
            {
            }
        }

        public ClipperPolygon(string xml, string nodeName)
        {
            _geoHelper = new GeoHelperTools();
            // An empty or null node name selects the CPolygons layout; any other value names the
            // element that holds a Loops list.
            if (!string.IsNullOrEmpty(nodeName))
            {
                _polyPoly = FromALXML(xml, nodeName);
            }
            else
            {
                _polyPoly = FromXML(xml);
            }
        }

        public ClipperPolygon(string xml)
        {
            _geoHelper = new GeoHelperTools();
            _polyPoly = FromXML(xml);
        }

        private List<List<IntPoint>> FromXML(string xml)
        {
            // DTDs are ignored and no resolver is set, so external references in the text are not
            // fetched. The expected layout is a CPolygons root with CPolygon children, each
            // holding IntPoint elements; a missing root makes SelectSingleNode return null and the
            // next call throw.
            XPathDocument doc = new System.Xml.XPath.XPathDocument(XmlReader.Create(new System.IO.StringReader(xml), new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }));
            XPathNavigator nav = doc.CreateNavigator();
            XPathNavigator nodePoly = nav.SelectSingleNode("CPolygons");
            XPathNodeIterator CPolyIt = nodePoly.Select("CPolygon");
            List<List<IntPoint>> polyPoly = new List<List<IntPoint>>();
            while (CPolyIt.MoveNext())
            {
                List<IntPoint> poly = new List<IntPoint>();
                XPathNodeIterator intPointIt = CPolyIt.Current.Select("IntPoint");
                while (intPointIt.MoveNext())
                {
                    // Coordinates are read as they stand, with no scaling by _resolution, so the
                    // output of ToXML reads back to the same stored points.
                    poly.Add(new IntPoint(intPointIt.Current.SelectSingleNode("@x").ValueAsLong, intPointIt.Current.SelectSingleNode("@y").ValueAsLong));
                }
                polyPoly.Add(poly);
            }
            return polyPoly;
        }

        private List<List<IntPoint>> FromALXML(string xml, string nodeName)
        {
            XPathDocument doc = new System.Xml.XPath.XPathDocument(XmlReader.Create(new System.IO.StringReader(xml), new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }));
            XPathNavigator nav = doc.CreateNavigator();
            // Expects the named element to hold a Loops child with Loop elements, each holding
            // VirPrim elements that carry a Kind attribute.
            XPathNavigator nodePoly = nav.SelectSingleNode(nodeName).SelectSingleNode("Loops");
            XPathNodeIterator ALPolIt = nodePoly.Select("Loop");
            List<List<IntPoint>> polyPoly = new List<List<IntPoint>>();

            while (ALPolIt.MoveNext())
            {
                List<IntPoint> poly = new List<IntPoint>();
                XPathNodeIterator ALPrimIt = ALPolIt.Current.Select("VirPrim");
                while (ALPrimIt.MoveNext())
                {
                    // Only arc and line kinds add points; any other kind is passed over without
                    // adding anything to the ring.
                    int primKind = ALPrimIt.Current.SelectSingleNode("@Kind").ValueAsInt;
                    switch (primKind)
                    {
                        case ArcKind: //Direction
                        case ReversedArcKind: //Direction, reversed
                            IntPoint center = IntPointFromXML(ALPrimIt.Current.SelectSingleNode("CenterPoint").OuterXml);
                            // Angles are read in degrees, and EndAngle is used as a sweep added to
                            // StartAngle, not as an absolute end. For StartAngle 90 and EndAngle
                            // 45, a normal arc runs from 90 to 135 degrees (in radians), and a
                            // reversed arc runs from 135 back to 90.
                            double startAngle = DegreeToRadian(ALPrimIt.Current.SelectSingleNode("@StartAngle").ValueAsDouble);
                            double endAngle = DegreeToRadian(ALPrimIt.Current.SelectSingleNode("@EndAngle").ValueAsDouble);
                            // The radius is scaled here by hand, while the center is scaled inside
                            // IntPointFromXML, so both end up in stored integers.
                            double arcRadius = ALPrimIt.Current.SelectSingleNode("@Radius").ValueAsDouble * _resolution;
                            if (primKind == ArcKind)
                            {
                                poly.AddRange(Clipper.BuildArc(center, startAngle, startAngle + endAngle, arcRadius));
                            }
                            else
                            {
                                poly.AddRange(Clipper.BuildArc(center, startAngle + endAngle, startAngle, arcRadius));
                            }
                            break;
                        case (int)ADEVirPrimType.ADELine: //Line 2 Points
                            // A line adds only its end point; its start is the previous
                            // primitive's last point, so each ring is built as a chain.
                            IntPoint p2 = IntPointFromXML(ALPrimIt.Current.SelectSingleNode("EndPoint").OuterXml);
                            poly.Add(p2);
                            break;
                        default:
                            break;
                    }
                }
                polyPoly.Add(poly);
            }
            return polyPoly;
        }

        public double Area
        {
            //The A array is implictly closed, so the last-to-first vertex pair needs to be included in the summation.             
            get
            {
                // The sum is computed only while _area is still zero and then kept; later point
                // changes leave the cached value as it is, and rings whose areas cancel to zero
                // are summed again on every read.
                if (_area == 0)
                {
                    foreach (List<IntPoint> poly in _polyPoly)
                    {
                        // Clipper.Area is signed, so rings wound opposite to the outer ones
                        // subtract and holes shrink the total. A 10 by 10 unit square is 1000 by
                        // 1000 stored, area 1,000,000, and dividing twice by 100 gives 100.
                        _area = _area - Clipper.Area(poly);
                    }
                }
                return Math.Abs(_area / _resolution / _resolution);
            }
        }


        public double GetCircumference(bool innerRingsAlso = true)
        {
            // An empty polygon gives 0 instead of indexing a first ring that is not there.
            if (_polyPoly.Count == 0)
            {
                return 0;
            }
            double circumference = 0.0;
            if (innerRingsAlso)
            {
                foreach (List<IntPoint> poly in _polyPoly)
                {
                    circumference += GetCircumferenceOfPoly(poly);
                }
            }
            else
            {
                // Only the first ring is measured, the one the class treats as the outer.
                circumference += GetCircumferenceOfPoly(_polyPoly[0]);
            }
            return circumference;
        }

        public double GetCircumferenceOfPoly(List<IntPoint> poly)
        {
            double circ = 0;
            // Walks consecutive pairs, then adds the closing edge back to poly[0]; an empty ring
            // throws here. A 1 by 1 unit square stored as 100 by 100 gives 4.
            IntPoint p1 = poly[0];
            for (int i = 1; i < poly.Count; i++)
            {
                IntPoint p2 = poly[i];
                circ += this.LengthOfLine(p1, p2);
                p1 = p2;
            }
            circ += this.LengthOfLine(p1, poly[0]);
            return circ;
        }

        public double GetLongestPart()
        {
            double max = 0;
            foreach (List<IntPoint> poly in _polyPoly)
            {
                // Empty rings are skipped, so a polygon with no points at all returns 0.
                if (poly.Count != 0)
                {
                    IntPoint p1 = poly[0];
                    for (int i = 1; i < poly.Count; i++)
                    {
                        IntPoint p2 = poly[i];
                        max = Math.Max(max, this.LengthOfLine(p1, p2));
                        p1 = p2;
                    }
                    // The implied closing edge counts as a part too.
                    max = Math.Max(max, this.LengthOfLine(p1, poly[0]));
                }
            }
            return max;
        }

        public int PolyCount
        {
            get
            {
                return _polyPoly.Count;
            }
        }

        public List<IntPoint> GetPolygon(int index)
        {
            return _polyPoly[index];
        }

        public ADEPoint GetPoint(int polyIndex, int ptIndex)
        {
            // The result is in plain units rounded to two decimals, with z set to 0.
            return IntPointToADEPoint(_polyPoly[polyIndex][ptIndex]);
        }

        public Point3D GetPoint3D(int polyIndex, int ptIndex)
        {
            return IntPointToPoint3D(_polyPoly[polyIndex][ptIndex]);
        }
        
        public Point3D GetPoint3D(int polyIndex, int ptIndex, double z)
        {
            return IntPointToPoint3D(_polyPoly[polyIndex][ptIndex], z);
        }

        public ClipperPolygon Difference(ClipperPolygon otherPoly)
        {
            return this.BooleanOperation(otherPoly, ClipType.ctDifference);
        }

        public ClipperPolygon Union(ClipperPolygon otherPoly)
        {
            return this.BooleanOperation(otherPoly, ClipType.ctUnion);
        }

        public ClipperPolygon Intersect(ClipperPolygon otherPoly)
        {
            return this.BooleanOperation(otherPoly, ClipType.ctIntersection);
        }

        public ClipperPolygon BooleanOperation(ClipperPolygon otherPoly, ClipType clipType)
        {
            // Both inputs use the even-odd fill rule, so where rings of one input overlap twice,
            // that area counts as outside.
            Clipper c = new Clipper();
            c.AddPolygons(_polyPoly, PolyType.ptSubject);
            c.AddPolygons(otherPoly._polyPoly, PolyType.ptClip);
            List<List<IntPoint>> solution = new List<List<IntPoint>>(); //this is polypoly
            c.Execute(clipType, solution, PolyFillType.pftEvenOdd, PolyFillType.pftEvenOdd);
            // The solution list is handed to the new instance without copying.
            return new ClipperPolygon(solution);
        }

        public ClipperPolygon BooleanOperation(List<ClipperPolygon> otherPolys, ClipType clipType)
        {
            Clipper c = new Clipper();
            c.AddPolygons(_polyPoly, PolyType.ptSubject);
            foreach (ClipperPolygon otherPoly in otherPolys)
            {
                // All other polygons join one clip set, so the operation runs once against their
                // combined even-odd area.
                c.AddPolygons(otherPoly._polyPoly, PolyType.ptClip);
            }
            List<List<IntPoint>> solution = new List<List<IntPoint>>(); //this is polypoly
            c.Execute(clipType, solution, PolyFillType.pftEvenOdd, PolyFillType.pftEvenOdd);
            return new ClipperPolygon(solution);
        }

        public ClipperPolygon CreateOffset(double delta)
        {
            // delta is in plain units and is scaled before offsetting, so 0.5 becomes 50 stored
            // units; corners use miter joins with a limit argument of 100.
            return new ClipperPolygon(Clipper.OffsetPolygons(_polyPoly, delta * _resolution, JoinType.jtMiter, 100));
        }

        public ClipperPolygon GetFrontalPolygon(Vector3D planeVector, Vector3D normaleVector, Point3D r, double inclination)
        {
            ClipperPolygon polyCpy = new ClipperPolygon();
            // Maps each flat ring into the plane spanned by the given vectors, moves it by r,
            // rotates it about the normal, and keeps only X and Y. The matrix has no offset of its
            // own because r is added separately, after scaling to stored integers.
            Matrix3D trans = this.GetMatrix(planeVector, normaleVector, new Point3D(0, 0, 0));
            // inclination is in degrees; the normal must be a unit vector for the matrix to be a
            // pure rotation.
            Matrix3D rot = GetRotationMatrix(normaleVector, inclination);
            foreach (List<IntPoint> poly in _polyPoly)
            {
                List<IntPoint> newPoly = new List<IntPoint>();
                foreach (IntPoint p in poly)
                {
                    //calculate point in x-y-plane
                    Point3D vertex3D = new Point3D(p.X, p.Y, 0);
                    Point3D vTrans = trans.Transform(vertex3D);
                    //translate
                    vTrans.X += r.X * _resolution;
                    vTrans.Y += r.Y * _resolution;
                    vTrans.Z += r.Z * _resolution;
                    //rotate in normaleVector-axis
                    Point3D vRot = rot.Transform(vTrans);
                    //get 2d coordinates (int) -> add to poly
                    newPoly.Add(new IntPoint(Convert.ToInt64(vRot.X), Convert.ToInt64(vRot.Y)));
                }
                polyCpy._polyPoly.Add(newPoly);
            }
            return polyCpy;
        }

        public ClipperPolygon GetFlatPolygonFromFrontal(Vector3D planeVector, Vector3D normaleVector, Point3D r, double inclination)
        {
            ClipperPolygon polyCpy = new ClipperPolygon();
            // Runs the steps of GetFrontalPolygon in reverse order: rotate, subtract r, then apply
            // the transposed basis. The transpose undoes the basis change only when the plane and
            // normal vectors have unit length and are at right angles.
            Matrix3D trans = TransposeMatrix(this.GetMatrix(planeVector, normaleVector, new Point3D(0, 0, 0)));
            Matrix3D rot = GetRotationMatrix(normaleVector, inclination);
            foreach (List<IntPoint> poly in _polyPoly)
            {
                List<IntPoint> newPoly = new List<IntPoint>();
                foreach (IntPoint p in poly)
                {
                    //calculate point in x-y-plane
                    Point3D vertex3D = new Point3D(p.X, p.Y, 0);
                    Point3D vRot = rot.Transform(vertex3D);
                    //translate
                    vRot.X -= r.X * _resolution;
                    vRot.Y -= r.Y * _resolution;
                    vRot.Z -= r.Z * _resolution;
                    //rotate in normaleVector-axis
                    Point3D vTrans = trans.Transform(vRot);
                    //get 2d coordinates (int) -> add to poly
                    newPoly.Add(new IntPoint(Convert.ToInt64(vTrans.X), Convert.ToInt64(vTrans.Y)));
                }
                polyCpy._polyPoly.Add(newPoly);
            }
            return polyCpy;
        }

        public ArrayList Triangulate(Vector3D planeVector, Vector3D normaleVector, Point3D r0)
        {
            ArrayList triangulateList = new ArrayList();
            //create transformation matrix
            //this matrix is used to transform the output from 2d (z=0) to 3d
            //and translate it to the original location (because Clipper works at the origin only)
            double xu = planeVector.X;
            double yu = planeVector.Y;
            double zu = planeVector.Z;
            double xv = normaleVector.X;
            double yv = normaleVector.Y;
            double zv = normaleVector.Z;
            double r01 = r0.X;
            double r02 = r0.Y;
            double r03 = r0.Z;
            // The rows are the normal vector, the cross product of the plane and normal vectors,
            // and the plane vector, with r0 as offset, the same matrix GetMatrix builds. Matrix3D
            // transforms row vectors, so a 2D point (x, y, 0) lands at r0 + x·normal + y·(plane ×
            // normal).
            Matrix3D matrix = new Matrix3D(xv, yv, zv, 0, yu * zv - zu * yv, zu * xv - xu * zv, xu * yv - yu * xv, 0, xu, yu, zu, 0, r01, r02, r03, 1);

            //create Polygon
            ArrayList polyList = this.ToPolygonArray();
            // Each entry is an outer ring with its holes attached, in plain units, as built by
            // ToPolygonArray.
            foreach (Poly2Tri.Polygon poly in polyList)
            {
                // A null entry ends the whole call with null, and the triangles already collected
                // are dropped.
                if (poly == null)
                {
                    return null;
                }
                // If one polygon fails to triangulate, its exception is swallowed and it adds no
                // triangles; the remaining polygons are still processed.
                try
                {
                    Poly2Tri.P2T.Triangulate(poly);
                    // Create array of triangles
                    IList<DelaunayTriangle> dt = poly.Triangles;
                    foreach (DelaunayTriangle tri in dt)
                    {
                        //apply matrix
                        Point3DCollection col = new Point3DCollection();
                        Point3D vertex = new Point3D(tri.Points[0].X, tri.Points[0].Y, 0);
                        col.Add(matrix.Transform(vertex));
                        vertex = new Point3D(tri.Points[1].X, tri.Points[1].Y, 0);
                        col.Add(matrix.Transform(vertex));
                        vertex = new Point3D(tri.Points[2].X, tri.Points[2].Y, 0);
                        col.Add(matrix.Transform(vertex));
                        // Each result entry is a Point3DCollection of exactly three points.
                        triangulateList.Add(col);
                    }
                }
                catch (Exception)
                {
                }
            }
            return triangulateList;
        }

        public void Translate(double tX, double tY)
        {
            // Offsets are in plain units and are rounded to whole stored units, so a shift of
            // 1.234 moves points by 123.
            long x = Convert.ToInt64(tX * _resolution);
            long y = Convert.ToInt64(tY * _resolution);
            foreach (List<IntPoint> poly in _polyPoly)
            {
                foreach (IntPoint p in poly)
                {
                    // Points are changed in place; this compiles through the foreach variable only
                    // because IntPoint is a reference type, so rings shared with other instances
                    // move too.
                    p.X = p.X + x;
                    p.Y = p.Y + y;
                }
            }
            // The cached extents are shifted only if Extents has been read before.
            if (_extents != null)
            {
                _extents.bottom = _extents.bottom + y;
                _extents.top = _extents.top + y;
                _extents.left = _extents.left + x;
                _extents.right = _extents.right + x;
            }
        }

        public void Mirror(bool xAxis)
        {
            // The center of the bounds is turned back into plain units because Translate scales
            // again. For left 0 and right 300 the center is 1.5, so the points move to -150..150,
            // flip, and move back.
            IntRect bounds = Bounds();
            double tX = xAxis ? (bounds.left + bounds.right) / 2.0 / _resolution : 0;
            double tY = !xAxis ? (bounds.bottom + bounds.top) / 2.0 / _resolution : 0;
            Translate(-tX, -tY);
            // xAxis true negates X, mirroring across the vertical line through the center; false
            // negates Y.
            long fX = xAxis ? -1 : 1;
            long fY = !xAxis ? -1 : 1;
            foreach (List<IntPoint> poly in this.PolyPoly)
            {
                foreach (IntPoint p in poly)
                {
                    p.X *= fX;
                    p.Y *= fY;
                }
            }
            Translate(tX, tY);

            // A reflection reverses each ring's winding, so the rings are reversed again to keep
            // outers and holes in their original orientation.
            foreach (List<IntPoint> poly in _polyPoly)
            {
                poly.Reverse();
            }
        }

        public void Rotate(double angle, double centerX = 0.0, double centerY = 0.0)
        {
            // The center is in plain units; the polygon is moved so the center sits at the origin,
            // rotated, then moved back.
            if (centerX != 0 || centerY != 0)
            {
                Translate(-centerX,-centerY);
            }

            double cosT = Math.Cos(DegreeToRadian(angle));
            double sinT = Math.Sin(DegreeToRadian(angle));

            foreach (List<IntPoint> poly in this.PolyPoly)
            {
                foreach (IntPoint p in poly)
                {
                    double oldX = p.X;
                    double oldY = p.Y;

                    // For positive angles this turns points clockwise when Y points up: 90 degrees
                    // maps (100, 0) to (0, -100).
                    double x = oldX * cosT + oldY * sinT;
                    double y = (-oldX) * sinT + oldY * cosT;

                    // Each point is rounded to the nearest stored integer, so repeated rotations
                    // can drift by a unit.
                    p.X = (long)Math.Round(x);
                    p.Y = (long)Math.Round(y);
                }
            }

            if (centerX != 0 || centerY != 0)
            {
                Translate(centerX, centerY);
            }
        }

        public bool IsInside(ClipperPolygon otherPoly)
        {
            // Any non-empty intersection counts, so a partial overlap also returns true.
            return this.Intersect(otherPoly).PolyCount > 0;
        }

        // the bounds of the points, not scaled to units
        private IntRect Bounds()
        {
            Clipper c = new Clipper();
            c.AddPolygons(_polyPoly, PolyType.ptSubject);
            return c.GetBounds();
        }

        public IntRect Extents
        {
            get
            {
                IntRect temp = Bounds();
                //hack for bounding box in wrong orientation
                long left = temp.left;
                long right = temp.right;
                long bottom = temp.bottom;
                long top = temp.top;
                // Left and right, top and bottom are reordered so left is the smaller X and top
                // the larger Y. They are then divided with integer division, which truncates: a
                // left of 1050 gives 10.
                _extents = new IntRect(Math.Min(left, right) / _resolution, Math.Max(top, bottom) / _resolution, Math.Max(left, right) / _resolution, Math.Min(top, bottom) / _resolution);
                return _extents;
            }
        }

        public double LengthOfLine(IntPoint p1, IntPoint p2)
        {
            double dx = p2.X - p1.X;
            double dy = p2.Y - p1.Y;
            // Distance in plain units: (0,0) to (300,400) is 500 stored, so 5 units.
            return Math.Sqrt(Math.Pow(dx, 2) + Math.Pow(dy, 2)) / _resolution;
        }

        //conversion methods
        public ADEProfile ToADEProfile()
        {
            // primCount counts lines, and each ring gets as many lines as points because a closing
            // line is added; so loops records each ring's point count as its line count.
            int primCount = 0;
            ArrayList prims = new ArrayList();
            ArrayList loops = new ArrayList();
            foreach (List<IntPoint> poly in _polyPoly)
            {
                loops.Add(poly.Count);
                // An empty ring throws here.
                IntPoint p0 = poly[0];
                for (int i = 1; i < poly.Count; i++)
                {
                    ADEVirPrim line = new ADEVirPrim();
                    line.CreateLine(IntPointToADEPoint(p0), IntPointToADEPoint(poly[i]));
                    p0 = poly[i];
                    prims.Add(line);

                    primCount = primCount + 1;
                }
                // The closing line from the last point back to the first is stored explicitly
                // here, unlike in _polyPoly.
                ADEVirPrim closingLine = new ADEVirPrim();
                closingLine.CreateLine(IntPointToADEPoint(p0), IntPointToADEPoint(poly[0]));
                prims.Add(closingLine);
                primCount = primCount + 1;
            }
            return new ADEProfile(_polyPoly.Count, primCount, loops, prims);
        }


        private IList<PolygonPoint> PolyToPolygonPoints(List<IntPoint> poly)
        {
            IList<PolygonPoint> points = new List<PolygonPoint>();
            foreach (IntPoint p in poly)
            {
                points.Add(IntPointToPolygonPoint(p));
            }
            return points;
        }

        //helper methods
        private IntPoint ADEPointToIntPoint(ADEPoint p)
        {
            // Convert.ToInt64 rounds to the nearest integer, so 1.234 becomes 123.
            long x = Convert.ToInt64(p.X * _resolution);
            long y = Convert.ToInt64(p.Y * _resolution);
            return new IntPoint(x, y);
        }

        private IntPoint Point3DToIntPoint(Point3D p)
        {
            long x = Convert.ToInt64(p.X * _resolution);
            long y = Convert.ToInt64(p.Y * _resolution);
            return (new IntPoint(x, y));
        }

        private IntPoint IntPointFromXML(string xml)
        {
            System.Xml.XPath.XPathDocument doc = new System.Xml.XPath.XPathDocument(new System.IO.StringReader(xml));
            System.Xml.XPath.XPathNavigator nav = doc.CreateNavigator();
            // Reads the x and y attributes of the fragment's root element and scales both by
            // _resolution.
            double x = nav.SelectSingleNode("*/@x").ValueAsDouble;
            double y = nav.SelectSingleNode("*/@y").ValueAsDouble;
            return new IntPoint(DoubleToLong(x), DoubleToLong(y));
        }

        public IntPoint IntPointFromDouble(double x, double y)
        {
            return new IntPoint(Convert.ToInt64(x * _resolution), Convert.ToInt64(y * _resolution));
        }

        private ADEPoint IntPointToADEPoint(IntPoint p)
        {
            return IntPointToADEPoint(p, 0);
        }

        private ADEPoint IntPointToADEPoint(IntPoint p, double z)
        {
            // Divides back to plain units and rounds to two decimals to drop floating error; with
            // a scale of 100 no stored precision is lost.
            double x = Math.Round((((double)p.X / (double)_resolution)), 2);
            double y = Math.Round((((double)p.Y / (double)_resolution)), 2);
            return new ADEPoint(x, y, z);
        }

        private Point3D IntPointToPoint3D(IntPoint p)
        {
            return IntPointToPoint3D(p, 0);
        }

        private Point3D IntPointToPoint3D(IntPoint p, double z)
        {
            double x = Math.Round((((double)p.X / (double)_resolution)), 2);
            double y = Math.Round((((double)p.Y / (double)_resolution)), 2);
            return new Point3D(x, y, z);
        }

        private PointF IntPointToPointF(IntPoint p)
        {
            float x = (float)Math.Round((((double)p.X / (double)_resolution)), 2);
            float y = (float)Math.Round((((double)p.Y / (double)_resolution)), 2);
            return new PointF(x, y);
        }

        private PolygonPoint IntPointToPolygonPoint(IntPoint p)
        {
            double x = Math.Round((((double)p.X / (double)_resolution)), 2);
            double y = Math.Round((((double)p.Y / (double)_resolution)), 2);
            return new PolygonPoint(x, y);
        }

        public Poly2Tri.Polygon ToPolygon()
        {
            Poly2Tri.Polygon poly = null;
            // Rings whose absolute stored area is 1 or less are skipped throughout this method;
            // the first ring that passes starts the polygon.
            if (Math.Abs(Clipper.Area(_polyPoly[0])) > 1)
            {
                poly = new Poly2Tri.Polygon(PolyToPolygonPoints(_polyPoly[0]));
            }
            for (int i = 1; i < _polyPoly.Count; i++)
            {
                // Rings wound like the first one add their points to the polygon; rings wound the
                // other way become holes, unless no polygon exists yet, in which case they start
                // it.
                if (Clipper.Orientation(_polyPoly[i]) == Clipper.Orientation(_polyPoly[0]))
                {
                    if (Math.Abs(Clipper.Area(_polyPoly[i])) > 1)
                    {
                        if (poly == null)
                        {
                            poly = new Poly2Tri.Polygon(PolyToPolygonPoints(_polyPoly[i]));
                        }
                        else
                        {
                            poly.AddPoints(PolyToPolygonPoints(_polyPoly[i]));
                        }
                    }
                }
                else
                {
                    if (Math.Abs(Clipper.Area(_polyPoly[i])) > 1)
                    {
                        if (poly == null)
                        {
                            poly = new Poly2Tri.Polygon(PolyToPolygonPoints(_polyPoly[i]));
                        }
                        else
                        {
                            Poly2Tri.Polygon hole = new Poly2Tri.Polygon(PolyToPolygonPoints(_polyPoly[i]));
                            poly.AddHole(hole);
                        }
                    }
                }
            }
            // Null when no ring's area exceeds 1; an empty polygon throws earlier, at
            // _polyPoly[0].
            return poly;
        }

        public ArrayList ToPolygonArray()
        {
            ArrayList polyArray = new ArrayList();
            //check for empty poly!!
            if (_polyPoly.Count == 0)
            {
                // An empty polygon gives an empty list rather than throwing on the first ring.
                return polyArray;
            }
            //remember index of last outer polygon
            int lastInpolyIndex = -1;
            //decide if adding outer or inner polygon 
            if (Clipper.Orientation(_polyPoly[0])) //Orientation is true when outer
            {
                // Rings wound like the first are outers; every other ring becomes a hole of the
                // most recent outer, so each hole must come after its outer in list order.
                for (int i = 0; i < this.PolyCount; i++)
                {
                    try
                    {
                        // A ring that fails to convert or attach is dropped by the empty catch,
                        // and the loop goes on.
                        List<IntPoint> poly = _polyPoly[i];
                        if (Clipper.Orientation(poly))
                        {  //outer
                            polyArray.Add(new Poly2Tri.Polygon(PolyToPolygonPoints(poly)));
                            lastInpolyIndex = polyArray.Count - 1; //remeber index
                        }
                        else
                        { //inner Poly
                            ((Poly2Tri.Polygon)polyArray[lastInpolyIndex]).AddHole(new Poly2Tri.Polygon(PolyToPolygonPoints(poly)));
                        }
                    }
                    catch
                    {
                    }
                }
            }
            else //Orientation is false when inner
            {
                // Same grouping with the test negated, so the outers are again the rings wound
                // like the first ring.
                for (int i = 0; i < this.PolyCount; i++)
                {
                    try
                    {
                        List<IntPoint> poly = _polyPoly[i];
                        if (!Clipper.Orientation(poly))
                        {  //outer
                            polyArray.Add(new Poly2Tri.Polygon(PolyToPolygonPoints(poly)));
                            lastInpolyIndex = polyArray.Count - 1; //remeber index
                        }
                        else
                        { //inner Poly
                            ((Poly2Tri.Polygon)polyArray[lastInpolyIndex]).AddHole(new Poly2Tri.Polygon(PolyToPolygonPoints(poly)));
                        }
                    }
                    catch
                    {
                    }
                }
            }
            return polyArray;
        }

        public void CleanPolygons(double minArea)
        {
            for (int i = _polyPoly.Count - 1; i >= 0; i--)
            {
                // minArea is in plain units squared and is scaled by 100 twice, so 0.5 compares
                // against 5000. The loop runs backwards, so RemoveAt never shifts a ring that has
                // not been checked yet.
                if (Math.Abs(Clipper.Area(_polyPoly[i])) < minArea * _resolution * _resolution)
                {
                    _polyPoly.RemoveAt(i);
                }
            }
        }

        public List<ClipperPolygon> SplitMultiplePolygons()
        {
            return SplitMultiplePolygons(false);
        }

        public List<ClipperPolygon> SplitMultiplePolygons(bool splitAlsoHoles)
        {
            if (PolyCount == 0)
            {
                // Returns null rather than an empty list when there are no rings.
                return null;
            }
            List<ClipperPolygon> singlePolys = new List<ClipperPolygon>();
            int lastInpolyIndex = -1;
            // Grouped as in ToPolygonArray: rings wound like the first start a new polygon, and
            // the others are added to the latest one. The ring lists are shared with this
            // instance, not copied.
            if (Clipper.Orientation(_polyPoly[0]))
            {
                foreach (List<IntPoint> poly in _polyPoly)
                {
                    if (Clipper.Orientation(poly))
                    {  //outer
                        ClipperPolygon p = new ClipperPolygon(poly);
                        singlePolys.Add(p);
                        lastInpolyIndex++;
                    }
                    else
                    { //inner Poly
                        singlePolys[lastInpolyIndex]._polyPoly.Add(poly);
                    }
                }
            }
            else
            {
                foreach (List<IntPoint> poly in _polyPoly)
                {
                    if (!Clipper.Orientation(poly))
                    {  //outer
                        ClipperPolygon p = new ClipperPolygon(poly);
                        singlePolys.Add(p);
                        lastInpolyIndex++;
                    }
                    else
                    { //inner Poly
                        singlePolys[lastInpolyIndex]._polyPoly.Add(poly);
                    }
                }
            }
            return singlePolys;
        }

        /// <summary>
        /// The rows are v2, v1 × v2 and v1, with r as offset, so a point (x, y, 0) goes to r + x·v2
        /// + y·(v1 × v2).
        /// </summary>
        private Matrix3D GetMatrix(Vector3D v1, Vector3D v2, Point3D r)
        {
            double xu = v1.X;
            double yu = v1.Y;
            double zu = v1.Z;
            double xv = v2.X;
            double yv = v2.Y;
            double zv = v2.Z;
            double r1 = r.X;
            double r2 = r.Y;
            double r3 = r.Z;
            return new Matrix3D(xv, yv, zv, 0, yu * zv - zu * yv, zu * xv - xu * zv, xu * yv - yu * xv, 0, xu, yu, zu, 0, r1, r2, r3, 1);
        }

        /// <summary>
        /// Axis-angle rotation with the angle given in degrees; a is expected to have unit length.
        /// </summary>
        private Matrix3D GetRotationMatrix(Vector3D a, double an)
        {
            an = DegreeToRadian(an);
            double vx = a.X;
            double vy = a.Y;
            double vz = a.Z;
            double cosA = Math.Cos(an);
            double sinA = Math.Sin(an);
            double oneMinusCosA = 1 - cosA;

            return new Matrix3D(
                (cosA + vx * vx * oneMinusCosA), (vx * vy * oneMinusCosA + vz * sinA), (vx * vz * oneMinusCosA - vy * sinA), 0,
                (vx * vy * oneMinusCosA - vz * sinA), (cosA + vy * vy * oneMinusCosA), (vy * vz * oneMinusCosA + vx * sinA), 0,
                (vx * vz * oneMinusCosA + vy * sinA), (vy * vz * oneMinusCosA - vx * sinA), (cosA + vz * vz * oneMinusCosA), 0,
                0, 0, 0, 1);
        }

        /// <summary>
        /// Swaps entries across the diagonal of the full 4x4 matrix; WPF names the fourth row
        /// OffsetX, OffsetY and OffsetZ, so these swap with M14, M24 and M34.
        /// </summary>
        private Matrix3D TransposeMatrix(Matrix3D m1)
        {
            return new Matrix3D()
            {
                M11 = m1.M11,
                M21 = m1.M12,
                M31 = m1.M13,
                OffsetX = m1.M14,

                M12 = m1.M21,
                M22 = m1.M22,
                M32 = m1.M23,
                OffsetY = m1.M24,

                M13 = m1.M31,
                M23 = m1.M32,
                M33 = m1.M33,
                OffsetZ = m1.M34,

                M14 = m1.OffsetX,
                M24 = m1.OffsetY,
                M34 = m1.OffsetZ,
                M44 = m1.M44
            };
        }

        private double DegreeToRadian(double angle)
        {
            return Math.PI * angle / 180.0;
        }

        /// <summary>
        /// Scales a plain-unit value to a stored integer, rounding to the nearest.
        /// </summary>
        private long DoubleToLong(double val)
        {
            return Convert.ToInt64(val * _resolution);
        }

        private double LongToDouble(long val)
        {
            return (double)val / (double)_resolution;
        }

        public string ToXML()
        {
            // Writes stored integers unscaled, in the layout FromXML reads back; the string grows
            // by repeated concatenation.
            string xml = "<CPolygons>";
            foreach (List<IntPoint> poly in _polyPoly)
            {
                xml = xml + "<CPolygon>";
                foreach (IntPoint p in poly)
                {
                    xml = xml + String.Format("<IntPoint x=\"{0}\" y=\"{1}\"/>", p.X.ToString(), p.Y.ToString());
                }
                xml = xml + "</CPolygon>";
            }
            xml = xml + "</CPolygons>";
            return xml;
        }

        public string ToXML(System.Globalization.NumberFormatInfo nfi)
        {
            string xml = "<CPolygons>";
            foreach (List<IntPoint> poly in _polyPoly)
            {
                xml = xml + "<CPolygon>";
                foreach (IntPoint p in poly)
                {
                    // Same layout, with the coordinates formatted by the given number format.
                    xml = xml + String.Format("<IntPoint x=\"{0}\" y=\"{1}\"/>", p.X.ToString(nfi), p.Y.ToString(nfi));
                }
                xml = xml + "</CPolygon>";
            }
            xml = xml + "</CPolygons>";
            return xml;
        }

        public GraphicsPath ToGraphicsPath()
        {
            GraphicsPath gp = new GraphicsPath();
            foreach (List<IntPoint> poly in _polyPoly)
            {
                //Poly to Point[]
                PointF[] points = new PointF[poly.Count];
                // Each ring becomes its own closed figure in plain units.
                int index = 0;
                foreach (IntPoint p in poly)
                {
                    points[index++] = this.IntPointToPointF(p);
                }
                gp.AddPolygon(points);
            }
            return gp;
        }

        public GraphicsPath CreateMeasuresPath(int scale = 1000, Font font = null)
        {
            // Instances made by the default constructor or by Clone have no helper yet.
            if (_geoHelper == null)
            {
                _geoHelper = new GeoHelperTools();
            }
            //font
            if (font == null)
            {
                IntRect bounds = Bounds();
                // The default font size is a fifth of the bounds height in plain units, so a
                // polygon 5 units tall gets size 1.
                font = new Font(FontFamily.GenericSansSerif, (float)Math.Abs((double)(bounds.top - bounds.bottom) / _resolution / 5));
            }
            GraphicsPath gp = new GraphicsPath();
            foreach (List<IntPoint> poly in _polyPoly)
            {
                // Starts from the last point, so the first label is for the implied closing edge;
                // after that, each edge is labelled once.
                Point3D p1 = this.IntPointToPoint3D(poly[poly.Count - 1]);
                foreach (IntPoint p in poly)
                {
                    Point3D p2 = this.IntPointToPoint3D(p);
                    double length = _geoHelper.LengthOfLine(p1, p2);
                    Vector3D normVec = _geoHelper.GetNormalVector(p1, p2);
                    Point3D center = new Point3D((p1.X + p2.X) / 2.0, (p1.Y + p2.Y) / 2.0, 0);
                    // The label goes at the edge midpoint, moved out by one font size along the
                    // normal from GeoHelperTools.
                    Point3D textPoint = new Point3D(center.X + font.Size * normVec.X, center.Y + font.Size * normVec.Y, 0);
                    // The length is divided by scale and formatted with two decimals in the
                    // current culture; with scale 1000, a length of 2500 shows as 2.50.
                    gp.AddString((length / scale).ToString("N2"), font.FontFamily, (int)font.Style, font.Size, new PointF((float)textPoint.X, (float)textPoint.Y), StringFormat.GenericDefault);
                    p1 = p2;
                }
            }
            return gp;
        }

        public ClipperPolygon Clone()
        {
            // Every point is copied, so the clone shares no rings with this instance; _geoHelper
            // and the cached area are not carried over.
            ClipperPolygon clipp = new ClipperPolygon();
            foreach (List<IntPoint> poly in _polyPoly)
            {
                List<IntPoint> newPoly = new List<IntPoint>();
                foreach (IntPoint intP in poly)
                {
                    newPoly.Add(new IntPoint(intP.X, intP.Y));
                }
                clipp.PolyPoly.Add(newPoly);
            }
            return clipp;

        }


        public void Solve()
        {
            List<ClipperEdge> edges = new List<ClipperEdge>();
            // The first window wraps around: the last point, then points 0, 1 and 2. Later windows
            // take four consecutive points, and the one with the highest Priority is kept in
            // priorityEdge. The first ring needs at least three points.
            edges.Add(new ClipperEdge(_polyPoly[0][_polyPoly[0].Count -1], _polyPoly[0][0], _polyPoly[0][1], _polyPoly[0][2]));
            ClipperEdge priorityEdge = edges[0];
            for(int i = 1; i < this._polyPoly[0].Count-2; i++)
            {
                ClipperEdge edge = new ClipperEdge(_polyPoly[0][i - 1], _polyPoly[0][i], _polyPoly[0][i+1], _polyPoly[0][i+2]);
                if(edge.Priority > priorityEdge.Priority)
                {
                    priorityEdge = edge;
                }
                edges.Add(edge);
            }
        }

    }
}
