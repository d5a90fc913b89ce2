// Adapter standing in for the clipping library the program compiled in (namespace Clipper, class IntPoint/IntRect):
// it gives the program the types and members it calls and hands clipping, areas, orientation and offsetting
// to the package VexTile.Clipper (whose IntPoint/IntRect are structs in namespace VexTile.ClipperLib).
using System;
using System.Collections.Generic;
using Lib = VexTile.ClipperLib;

namespace Clipper
{
    public class IntPoint
    {
        public long X;
        public long Y;

        public IntPoint(long X, long Y)
        {
            this.X = X;
            this.Y = Y;
        }
    }

    public class IntRect
    {
        public long left;
        public long top;
        public long right;
        public long bottom;

        public IntRect(long l, long t, long r, long b)
        {
            left = l;
            top = t;
            right = r;
            bottom = b;
        }
    }

    /// <summary>
    /// Offers intersection, union and difference only, while Clipper's ClipType also has ctXor.
    /// </summary>
    public enum ClipType
    {
        ctIntersection = Lib.ClipType.ctIntersection,
        ctUnion = Lib.ClipType.ctUnion,
        ctDifference = Lib.ClipType.ctDifference
    }

    public enum PolyType
    {
        ptSubject = Lib.PolyType.ptSubject,
        ptClip = Lib.PolyType.ptClip
    }

    /// <summary>
    /// Only even-odd filling is offered here, while Clipper's PolyFillType also has non-zero
    /// filling.
    /// </summary>
    public enum PolyFillType
    {
        pftEvenOdd = Lib.PolyFillType.pftEvenOdd
    }

    /// <summary>
    /// Only mitred joins are offered here, while Clipper's JoinType also has square and round
    /// joins.
    /// </summary>
    public enum JoinType
    {
        jtMiter = Lib.JoinType.jtMiter
    }

    public class Clipper
    {
        //arcs are built with this many segments per full circle
        private const int ArcSegmentsPerCircle = 360;

        private readonly Lib.Clipper _clipper = new Lib.Clipper();

        public bool AddPolygons(List<List<IntPoint>> ppg, PolyType polyType)
        {
            return _clipper.AddPolygons(ToLib(ppg), (Lib.PolyType)polyType);
        }

        public bool Execute(ClipType clipType, List<List<IntPoint>> solution, PolyFillType subjFillType, PolyFillType clipFillType)
        {
            List<List<Lib.IntPoint>> result = new List<List<Lib.IntPoint>>();
            bool succeeded = _clipper.Execute((Lib.ClipType)clipType, result, (Lib.PolyFillType)subjFillType, (Lib.PolyFillType)clipFillType);
            solution.Clear();
            solution.AddRange(FromLib(result));
            return succeeded;
        }

        public IntRect GetBounds()
        {
            Lib.IntRect r = _clipper.GetBounds();
            return new IntRect(r.left, r.top, r.right, r.bottom);
        }

        public static double Area(List<IntPoint> poly)
        {
            return Lib.Clipper.Area(ToLib(poly));
        }

        public static bool Orientation(List<IntPoint> poly)
        {
            return Lib.Clipper.Orientation(ToLib(poly));
        }

        public static List<List<IntPoint>> OffsetPolygons(List<List<IntPoint>> poly, double delta, JoinType jointype, double MiterLimit)
        {
            return FromLib(Lib.Clipper.OffsetPolygons(ToLib(poly), delta, (Lib.JoinType)jointype, MiterLimit));
        }

        /// <summary>
        /// Points of a circular arc around pt with radius r, from angle a1 to angle a2 (radians, both ends included).
        /// </summary>
        public static List<IntPoint> BuildArc(IntPoint pt, double a1, double a2, double r)
        {
            int steps = Math.Max(1, (int)Math.Ceiling(Math.Abs(a2 - a1) * ArcSegmentsPerCircle / (2 * Math.PI)));
            List<IntPoint> result = new List<IntPoint>(steps + 1);
            for (int i = 0; i <= steps; i++)
            {
                double a = a1 + (a2 - a1) * i / steps;
                result.Add(new IntPoint(pt.X + (long)Math.Round(Math.Cos(a) * r), pt.Y + (long)Math.Round(Math.Sin(a) * r)));
            }
            return result;
        }

        private static List<Lib.IntPoint> ToLib(List<IntPoint> poly)
        {
            List<Lib.IntPoint> result = new List<Lib.IntPoint>(poly.Count);
            foreach (IntPoint p in poly)
            {
                result.Add(new Lib.IntPoint(p.X, p.Y));
            }
            return result;
        }

        private static List<List<Lib.IntPoint>> ToLib(List<List<IntPoint>> polys)
        {
            List<List<Lib.IntPoint>> result = new List<List<Lib.IntPoint>>(polys.Count);
            foreach (List<IntPoint> poly in polys)
            {
                result.Add(ToLib(poly));
            }
            return result;
        }

        private static List<List<IntPoint>> FromLib(List<List<Lib.IntPoint>> polys)
        {
            List<List<IntPoint>> result = new List<List<IntPoint>>(polys.Count);
            foreach (List<Lib.IntPoint> poly in polys)
            {
                List<IntPoint> newPoly = new List<IntPoint>(poly.Count);
                foreach (Lib.IntPoint p in poly)
                {
                    newPoly.Add(new IntPoint(p.X, p.Y));
                }
                result.Add(newPoly);
            }
            return result;
        }
    }
}
