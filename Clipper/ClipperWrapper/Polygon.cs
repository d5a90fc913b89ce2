/*
 * Models polygons as loops of straight or arc edges. A Polygon holds loops, each loop holds edges
 * and a flag marking it as a hole, and each edge works out its center point and length once, in
 * its constructor. The properties are plain auto-properties, so later changes to points or angles
 * do not update derived values.
 */
using System;
using System.Collections.Generic;

namespace ClipperWrapper
{
    public class PolyPoint
    {
        public double X { get; set; }
        public double Y { get; set; }
        public PolyPoint(double x, double y)
        {
            this.X = x;
            this.Y = y;
        }
    }
    public class Edge
    {
        public PolyPoint StartPoint { get; set; }
        public PolyPoint EndPoint { get; set; }
        public PolyPoint CenterPoint { get; set; }
        public double Length { get; protected set; }
    }

    public class LineEdge : Edge
    {
        public LineEdge(PolyPoint s, PolyPoint e)
        {
            this.StartPoint = s;
            this.EndPoint = e;
            // For a line the center is the midpoint, so (0,0) to (4,2) gives (2,1) and a length of
            // sqrt(20), about 4.47.
            this.CenterPoint = new PolyPoint((s.X + e.X)/2, (s.Y + e.Y)/2);
            this.Length = Math.Sqrt(Math.Pow(e.X - s.X, 2) + Math.Pow(e.Y - s.Y, 2));
        } 
    }

    public class ArcEdge : Edge
    {
        public double Radius { get; internal set; }
        public double StartAngle { get; internal set; }
        public double EndAngle { get; internal set; }

        private PolyPoint _midPoint;
        
        public ArcEdge(PolyPoint s, PolyPoint e, PolyPoint p)
        {
            this.StartPoint = s;
            this.EndPoint = e;
            this._midPoint = p;
        }

        /// <summary>
        /// Angles are in degrees and are converted to radians for Cos and Sin.
        /// </summary>
        public ArcEdge(PolyPoint c, double s, double e, double r)
        {
            this.CenterPoint = c;
            this.StartAngle = s;
            this.EndAngle = e;
            this.Radius = r;
            this.StartPoint = new PolyPoint(c.X + r*Math.Cos(s*Math.PI/180), c.Y + r*Math.Sin(s*Math.PI/180));
            this.EndPoint = new PolyPoint(c.X + r*Math.Cos(e*Math.PI/180), c.Y + r*Math.Sin(e*Math.PI/180));
            // Sweep runs counterclockwise from start to end, so start 350 and end 10 gives -340,
            // wrapped to 20; equal angles give 0.
            double sweep = EndAngle - StartAngle;
            if (sweep < 0) sweep += 360;
            // Arc length is the circumference times the swept fraction, so radius 2 over 90
            // degrees gives pi.
            this.Length = 2*Math.PI*Radius*sweep/360;
        }
    }

    public class PolygonLoop
    {
        public bool IsHole { get; protected set; }
        public List<Edge> Edges { get; protected set; }
        
        public PolygonLoop(List<Edge> edges)
        {
            this.Edges = edges;
            // Loops built without a flag count as outer boundaries.
            this.IsHole = false;
        }

        public PolygonLoop(List<Edge> edges, bool isHole)
        {
            this.Edges = edges;
            this.IsHole = isHole;
        }
    }

    public class Polygon
    {
        public List<PolygonLoop> Loops { get; protected set; }
        
        public Polygon(List<PolygonLoop> loops)
        {
            this.Loops = loops;
        }
    }
}
