/*
 * Adds geometry operations to the profile: arcs flattened into line chains, Boolean operations
 * through Clipper on integer-scaled polygons, projection into a plane seen from above, drawing
 * through the CAD host, and a split into rectangles, triangles and circular segments. ToLines is
 * the common first step, and ToIntPolygons, GetTopProfile and CalculateTriRects each work on its
 * straight edges. A profile keeps parallel lists: _PrimsPerLoop gives, in order, how many entries
 * of _Prims belong to each loop, so every loop walk carries a running start index.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Media.Media3D;
using ClipperLib = Clipper;

namespace ADEWrapper
{
    public partial class ADEProfile
    {
        //clipping works on integer coordinates: profile units * _resolution
        private const int _resolution = 100;
        /// <summary>
        /// Tolerance for lengths and heights: strips, rectangle sides and triangles smaller than
        /// this are dropped or treated as equal.
        /// </summary>
        private const double _eps = 1e-6;

        //clone where every circular arc is replaced by lines, n lines per full circle; points and other prims are left out
        public ADEProfile ToLines(int n)
        {
            ArrayList prims = new ArrayList();
            ArrayList primsPerLoop = new ArrayList();
            // Index in _Prims of the current loop's first prim.
            int start = 0;
            for (int i = 0; i < _nLoops; i++)
            {
                int count = (int)_PrimsPerLoop[i];
                // Where this loop's output begins in prims, so prims.Count - before is its line
                // count.
                int before = prims.Count;
                for (int j = start; j < start + count; j++)
                {
                    ADEVirPrim vp = (ADEVirPrim)_Prims[j];
                    if (vp._type == ADEVirPrimType.ADELine)
                    {
                        prims.Add(vp.Clone());
                    }
                    else if (vp._type == ADEVirPrimType.ADECircArc)
                    {
                        //the arc runs from the end of the prim before it
                        ADEPoint previous = null;
                        // The arc continues from the last line already emitted for this loop; for
                        // a loop's first prim it is the loop's last prim's end, since the loop
                        // closes there, and otherwise previous stays null and the arc keeps its
                        // stored direction.
                        if (prims.Count > before)
                            previous = ((ADEVirPrim)prims[prims.Count - 1])._p2;
                        else if (((ADEVirPrim)_Prims[start + count - 1])._type == ADEVirPrimType.ADELine)
                            previous = ((ADEVirPrim)_Prims[start + count - 1])._p2;
                        // The list always runs from angle _a toward _a + _b, whichever way the
                        // loop goes.
                        List<ADEPoint> points = ArcPoints(vp, n);
                        // When the arc's far end is nearer to previous, the list is reversed so
                        // the new lines join the loop end to start.
                        if (previous != null && GeometryHelpers.Distance(previous, points[points.Count - 1]) < GeometryHelpers.Distance(previous, points[0]))
                            points.Reverse();
                        // Starting at 1 turns steps + 1 points into steps lines.
                        for (int k = 1; k < points.Count; k++)
                        {
                            ADEVirPrim line = new ADEVirPrim();
                            line.CreateLine(points[k - 1], points[k]);
                            prims.Add(line);
                        }
                    }
                }
                // A loop that yields no lines, for example one holding only points, is dropped, so
                // the result can have fewer loops.
                if (prims.Count > before)
                    primsPerLoop.Add(prims.Count - before);
                start += count;
            }
            // Extents are not computed here; callers that need them call CalcExtents.
            return new ADEProfile(primsPerLoop.Count, prims.Count, primsPerLoop, prims);
        }

        private static List<ADEPoint> ArcPoints(ADEVirPrim arc, int n)
        {
            // The number of lines is proportional to the swept angle: _b = 90, n = 360 gives 90
            // lines; _b = -180, n = 4 gives 2, with points at _a, _a - 90 and _a - 180. With n =
            // 1, any arc up to a full circle gets one line, its chord.
            int steps = Math.Max(1, (int)Math.Ceiling(Math.Abs(arc._b) * n / 360.0));
            List<ADEPoint> points = new List<ADEPoint>();
            for (int k = 0; k <= steps; k++)
            {
                // Angles are in degrees; _p1 is the centre and _r the radius.
                double angle = (arc._a + arc._b * k / steps) * Math.PI / 180.0;
                points.Add(new ADEPoint(arc._p1.X + arc._r * Math.Cos(angle), arc._p1.Y + arc._r * Math.Sin(angle)));
            }
            return points;
        }

        public ADEProfile BoolOperation(ADEProfile profile2, ProfileBoolOpType opType)
        {
            // Any operation other than BoolDif and BoolUnion yields the intersection.
            ClipperLib.ClipType clipType = ClipperLib.ClipType.ctIntersection;
            switch (opType)
            {
                case ProfileBoolOpType.BoolDif: clipType = ClipperLib.ClipType.ctDifference; break;
                case ProfileBoolOpType.BoolUnion: clipType = ClipperLib.ClipType.ctUnion; break;
            }

            ClipperLib.Clipper c = new ClipperLib.Clipper();
            // This profile is the subject and profile2 the clip, so a difference is this minus
            // profile2.
            c.AddPolygons(ToIntPolygons(), ClipperLib.PolyType.ptSubject);
            c.AddPolygons(profile2.ToIntPolygons(), ClipperLib.PolyType.ptClip);
            List<List<ClipperLib.IntPoint>> solution = new List<List<ClipperLib.IntPoint>>();
            // Even-odd fill on both sides makes nested loops act as holes.
            c.Execute(clipType, solution, ClipperLib.PolyFillType.pftEvenOdd, ClipperLib.PolyFillType.pftEvenOdd);

            ArrayList prims = new ArrayList();
            ArrayList primsPerLoop = new ArrayList();
            foreach (List<ClipperLib.IntPoint> poly in solution)
            {
                for (int i = 0; i < poly.Count; i++)
                {
                    ClipperLib.IntPoint p1 = poly[i];
                    // The modulo joins the last point back to the first, closing each result loop.
                    ClipperLib.IntPoint p2 = poly[(i + 1) % poly.Count];
                    ADEVirPrim line = new ADEVirPrim();
                    // Dividing by _resolution returns to profile units, so result coordinates are
                    // multiples of 0.01 and all arcs come back as lines.
                    line.CreateLine((double)p1.X / _resolution, (double)p1.Y / _resolution, (double)p2.X / _resolution, (double)p2.Y / _resolution);
                    prims.Add(line);
                }
                primsPerLoop.Add(poly.Count);
            }
            ADEProfile result = new ADEProfile(primsPerLoop.Count, prims.Count, primsPerLoop, prims);
            result.CalcExtents();
            return result;
        }

        private List<List<ClipperLib.IntPoint>> ToIntPolygons()
        {
            // Arcs become 360 lines per full circle before the conversion to integers.
            ADEProfile lines = ToLines(360);
            List<List<ClipperLib.IntPoint>> polys = new List<List<ClipperLib.IntPoint>>();
            int start = 0;
            for (int i = 0; i < lines._nLoops; i++)
            {
                List<ClipperLib.IntPoint> poly = new List<ClipperLib.IntPoint>();
                for (int j = start; j < start + (int)lines._PrimsPerLoop[i]; j++)
                {
                    // In a closed loop each line's end is the next line's start, so the start
                    // points alone list the vertices.
                    ADEPoint p = ((ADEVirPrim)lines._Prims[j])._p1;
                    // Scaling by 100 and rounding to the nearest integer: x = 1.234 becomes 123.
                    poly.Add(new ClipperLib.IntPoint(Convert.ToInt64(p.X * _resolution), Convert.ToInt64(p.Y * _resolution)));
                }
                start += (int)lines._PrimsPerLoop[i];
                polys.Add(poly);
            }
            return polys;
        }

        //the profile lying in the plane (a, b, origin) seen from above: x*b + y*(a x b) + origin, arcs as lines
        public ADEProfile GetTopProfile(Vector3D a, Vector3D b, Point3D origin)
        {
            // The points of the flattened clone are replaced below, not changed in place, so this
            // profile is not moved.
            ADEProfile profile = ToLines(360);
            foreach (ADEVirPrim vp in profile._Prims)
            {
                // Inclination 0 means no rotation about b.
                vp._p1 = GeometryHelpers.ToFrontal(vp._p1, a, b, origin, 0);
                vp._p2 = GeometryHelpers.ToFrontal(vp._p2, a, b, origin, 0);
            }
            profile.CalcExtents();
            return profile;
        }

        public void DrawInARCHline()
        {
            // When no host can be attached, nothing is drawn and no error is raised.
            CADHost.Host host = CADHost.Host.Attach();
            if (host != null)
                host.Draw(ToXML(NumberFormatInfo.InvariantInfo, false));
        }

        //splits the profile into rectangles and triangles (horizontal strips between the corner heights, each cut at its
        //slanted sides) and one circular segment per arc, added where the arc bulges out, taken off where it bulges in
        private void CalculateTriRects()
        {
            // Results of an earlier run are cleared first.
            _TriRects.Clear();
            List<double[]> edges = new List<double[]>();
            // With one line per full circle, each arc becomes its chord, so the edges form a
            // polygon; the part between arc and chord is added later as a circular segment.
            foreach (ADEVirPrim vp in ToLines(1)._Prims)
            {
                edges.Add(new double[] { vp._p1.X, vp._p1.Y, vp._p2.X, vp._p2.Y });
            }

            // Every end point height is a strip boundary; repeated heights give zero-height strips
            // that are skipped below.
            List<double> heights = new List<double>();
            foreach (double[] e in edges)
            {
                heights.Add(e[1]);
                heights.Add(e[3]);
            }
            heights.Sort();

            List<double[]> rectangles = new List<double[]>(); //left, right, bottom, top
            for (int i = 1; i < heights.Count; i++)
            {
                double y0 = heights[i - 1], y1 = heights[i];
                if (y1 - y0 < _eps)
                    continue;
                // Edges are tested at mid-height, so an edge that only touches a strip corner or
                // is horizontal is not counted as a side.
                double ym = (y0 + y1) / 2;
                List<double[]> crossings = new List<double[]>(); //x at y0, x at y1, x at ym
                foreach (double[] e in edges)
                {
                    // The half-open test counts each edge crossing the mid-height once.
                    if ((e[1] < ym) != (e[3] < ym))
                        crossings.Add(new double[] { XAt(e, y0), XAt(e, y1), XAt(e, ym) });
                }
                // Sorted by x at mid-height, crossings pair up as inside spans by the even-odd
                // rule: x = 0, 4, 6, 10 gives the spans 0 to 4 and 6 to 10.
                crossings.Sort((p, q) => p[2].CompareTo(q[2]));
                for (int k = 0; k + 1 < crossings.Count; k += 2)
                {
                    AddTrapezoid(crossings[k][0], crossings[k][1], crossings[k + 1][0], crossings[k + 1][1], y0, y1, rectangles);
                }
            }

            //rectangles of neighbouring strips with the same sides are one
            for (int i = 0; i < rectangles.Count; i++)
            {
                // After a merge, j restarts at the end because the grown rectangle may now touch
                // others: [0,4,0,2] and [0,4,2,5] become [0,4,0,5].
                for (int j = rectangles.Count - 1; j > i; j--)
                {
                    double[] r = rectangles[i], s = rectangles[j];
                    if (Math.Abs(r[0] - s[0]) < _eps && Math.Abs(r[1] - s[1]) < _eps && (Math.Abs(r[3] - s[2]) < _eps || Math.Abs(r[2] - s[3]) < _eps))
                    {
                        r[2] = Math.Min(r[2], s[2]);
                        r[3] = Math.Max(r[3], s[3]);
                        rectangles.RemoveAt(j);
                        j = rectangles.Count;
                    }
                }
            }
            foreach (double[] r in rectangles)
            {
                double w = r[1] - r[0], h = r[3] - r[2];
                // For a rectangle a is the width, b the height and area w * h; its outline runs
                // counterclockwise from the bottom left.
                AddTriRect(ADETriRectAreaType.ADETriRectRectangle, w, h, 0, w * h, PolygonProfile(r[0], r[2], r[1], r[2], r[1], r[3], r[0], r[3]));
            }

            // Segments come from the arcs of the original prims, not of the flattened copy.
            foreach (ADEVirPrim vp in _Prims)
            {
                if (vp._type != ADEVirPrimType.ADECircArc)
                    continue;
                double theta = Math.Abs(vp._b) * Math.PI / 180.0;
                // Segment area r²(θ − sin θ)/2: with r = 1 and a half circle (θ = π), it gives
                // π/2.
                double area = vp._r * vp._r * (theta - Math.Sin(theta)) / 2;
                double mid = (vp._a + vp._b / 2) * Math.PI / 180.0;
                // If the arc's midpoint lies inside the chord polygon, the arc bulges inward and
                // its segment is subtracted.
                if (IsInside(edges, vp._p1.X + vp._r * Math.Cos(mid), vp._p1.Y + vp._r * Math.Sin(mid)))
                    area = -area;
                // With n = 1 the arc gives just its two end points, and the chord runs back from
                // the end to the start to close the loop.
                List<ADEPoint> ends = ArcPoints(vp, 1);
                ADEVirPrim chord = new ADEVirPrim();
                chord.CreateLine(ends[ends.Count - 1].X, ends[ends.Count - 1].Y, ends[0].X, ends[0].Y);
                ArrayList segmentPrims = new ArrayList();
                segmentPrims.Add(vp.Clone());
                segmentPrims.Add(chord);
                ArrayList perLoop = new ArrayList();
                perLoop.Add(2);
                // a is the arc length rθ, b the chord length 2r sin(θ/2), c the radius.
                AddTriRect(ADETriRectAreaType.ADETriRectCircuarSegment, vp._r * theta, 2 * vp._r * Math.Sin(theta / 2), vp._r, area, new ADEProfile(1, 2, perLoop, segmentPrims));
            }

            foreach (ADETriRect tri in _TriRects)
            {
                // Without a set result format the formulas use the invariant culture.
                tri.CalculateFormula(_TriRectResultFormat ?? NumberFormatInfo.InvariantInfo, 1000);
            }
        }

        private static double XAt(double[] e, double y)
        {
            // Callers pass only edges whose ends lie on opposite sides of y, so e[3] − e[1] is
            // never zero.
            return e[0] + (e[2] - e[0]) * (y - e[1]) / (e[3] - e[1]);
        }

        //the piece of a strip between a left side (xl0,y0)-(xl1,y1) and a right side (xr0,y0)-(xr1,y1)
        private void AddTrapezoid(double xl0, double xl1, double xr0, double xr1, double y0, double y1, List<double[]> rectangles)
        {
            double h = y1 - y0;
            // The rectangle lies between the inner ends of both sides: xl0 = 0, xl1 = 2, xr0 = 10,
            // xr1 = 8 gives a rectangle from 2 to 8 and a triangle 2 wide on each side.
            double innerLeft = Math.Max(xl0, xl1), innerRight = Math.Min(xr0, xr1);
            // The left side's inner end lies right of the right side's, so no rectangle fits; the
            // quadrilateral is split along a diagonal instead.
            if (innerRight < innerLeft - _eps)
            {
                //sheared: two triangles
                AddTriangle(xl0, y0, xr0, y0, xr1, y1);
                AddTriangle(xl0, y0, xr1, y1, xl1, y1);
                return;
            }
            if (innerRight - innerLeft > _eps)
                rectangles.Add(new double[] { innerLeft, innerRight, y0, y1 });
            if (Math.Abs(xl1 - xl0) > _eps)
            {
                // The right angle sits at the rectangle's corner, so the triangle fills the part
                // outside the rectangle on the left.
                ADEProfile p = xl0 < xl1 ? PolygonProfile(xl0, y0, xl1, y0, xl1, y1) : PolygonProfile(xl0, y0, xl0, y1, xl1, y1);
                AddTriRect(ADETriRectAreaType.ADETriRectRightTriangle, Math.Abs(xl1 - xl0), h, 0, Math.Abs(xl1 - xl0) * h / 2, p);
            }
            if (Math.Abs(xr1 - xr0) > _eps)
            {
                // The same on the right side, mirrored.
                ADEProfile p = xr0 > xr1 ? PolygonProfile(xr1, y0, xr0, y0, xr1, y1) : PolygonProfile(xr0, y0, xr1, y1, xr0, y1);
                AddTriRect(ADETriRectAreaType.ADETriRectRightTriangle, Math.Abs(xr1 - xr0), h, 0, Math.Abs(xr1 - xr0) * h / 2, p);
            }
        }

        private void AddTriangle(double x0, double y0, double x1, double y1, double x2, double y2)
        {
            // Half the absolute cross product of two sides gives the triangle's area.
            double area = Math.Abs((x1 - x0) * (y2 - y0) - (x2 - x0) * (y1 - y0)) / 2;
            // Degenerate, near-flat triangles are not added.
            if (area < _eps)
                return;
            // a, b and c are the three side lengths in order around the triangle.
            double a = Math.Sqrt((x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0));
            double b = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1));
            double c = Math.Sqrt((x0 - x2) * (x0 - x2) + (y0 - y2) * (y0 - y2));
            AddTriRect(ADETriRectAreaType.ADETriRectTriangle, a, b, c, area, PolygonProfile(x0, y0, x1, y1, x2, y2));
        }

        private void AddTriRect(ADETriRectAreaType type, double a, double b, double c, double area, ADEProfile profile)
        {
            ADETriRect tri = new ADETriRect();
            tri.aType = type;
            tri.a = a;
            tri.b = b;
            tri.c = c;
            tri.Area = area;
            // Each part's extents are computed before it is stored.
            profile.CalcExtents();
            tri.Profile = profile;
            _TriRects.Add(tri);
        }

        //one loop of lines through the points x0,y0,x1,y1,...
        private static ADEProfile PolygonProfile(params double[] xy)
        {
            ArrayList prims = new ArrayList();
            int n = xy.Length / 2;
            for (int i = 0; i < n; i++)
            {
                ADEVirPrim line = new ADEVirPrim();
                // The modulo wraps the last point to the first: for three points, i = 2 joins
                // values 4, 5 back to 0, 1.
                line.CreateLine(xy[2 * i], xy[2 * i + 1], xy[(2 * i + 2) % xy.Length], xy[(2 * i + 3) % xy.Length]);
                prims.Add(line);
            }
            ArrayList perLoop = new ArrayList();
            perLoop.Add(n);
            return new ADEProfile(1, n, perLoop, prims);
        }

        //even-odd test of a point against the edges
        private static bool IsInside(List<double[]> edges, double x, double y)
        {
            bool inside = false;
            foreach (double[] e in edges)
            {
                // A ray to the right of the point toggles the state at each edge it crosses; the
                // half-open height test counts a shared vertex once.
                if ((e[1] > y) != (e[3] > y) && x < XAt(e, y))
                    inside = !inside;
            }
            return inside;
        }
    }
}
