// Stand-in for the straight-skeleton library (package straightskeleton) Roof.cs calls: a weighted straight skeleton
// of one outline. Each edge rises inward at its own slope (Machine angle from the vertical: 0 = vertical gable,
// pi/2 = flat); the result is one roof face per outline edge, in edge order, with heights as z.
using System;
using System.Collections.Generic;
using java.util;
using javax.vecmath;
using utils;

namespace straightskeleton
{
    public class Corner : Point3d
    {
        public Corner(double x, double y, double z)
            : base(x, y, z)
        {
        }
    }

    /// <summary>Slope of an edge: angle of its face from the vertical, in radians</summary>
    public class Machine
    {
        internal readonly double angle;

        public Machine(double angle)
        {
            this.angle = angle;
        }
    }

    public class Edge
    {
        public Corner start, end;
        public Machine machine;
        public LinearForm3D linearForm;

        public Edge(Corner start, Corner end)
        {
            this.start = start;
            this.end = end;
        }

        public double getAngle()
        {
            return machine.angle;
        }
    }

    public class Output
    {
        /// <summary>Faces keyed by their input edge, in input-edge order</summary>
        public Map faces;

        public class Face
        {
            public Edge edge;
            /// <summary>One loop of Point3d: the edge's start and end, then up over the skeleton back to the start (none for an edge without length)</summary>
            public LoopL points;
        }
    }

    public class Skeleton
    {
        public Output output;
        private readonly LoopL _input;

        /// <param name="input">loops of Edge; the first (outer) one is used</param>
        /// <param name="flag">kept for the callers' signature; this stand-in has no option behind it</param>
        public Skeleton(LoopL input, bool flag)
        {
            _input = input;
        }

        // wavefront edge: the input edge's line moving inward at speed (horizontal distance per height)
        private class WEdge
        {
            internal int face;
            internal double ax, ay, ux, uy, nx, ny, speed;
        }

        // wavefront vertex: position (px, py) at height t0, velocity (vx, vy) per height, trace start (sx, sy, sz)
        private class WVertex
        {
            internal double px, py, t0, vx, vy, sx, sy, sz;
            internal WEdge inEdge, outEdge;
            internal double X(double t) { return px + vx * (t - t0); }
            internal double Y(double t) { return py + vy * (t - t0); }
        }

        private List<Point3d[]>[] _arcs;
        private double _tol;

        /// <summary>Computes the skeleton; throws when the outline has no roof (too few edges, flat slope, no solution)</summary>
        public void skeleton()
        {
            List<Edge> edges = new List<Edge>();
            foreach (Edge e in _input.loops[0])
                edges.Add(e);
            int n = edges.Count;
            if (n < 3)
                throw new ArgumentException("an outline needs three edges");

            double area = 0, scale = 0;
            foreach (Edge e in edges)
            {
                area += e.start.x * e.end.y - e.end.x * e.start.y;
                scale = Math.Max(scale, Math.Max(Math.Abs(e.start.x), Math.Abs(e.start.y)));
                scale = Math.Max(scale, Math.Sqrt(Math.Pow(e.end.x - e.start.x, 2) + Math.Pow(e.end.y - e.start.y, 2)));
            }
            double side = area > 0 ? 1 : -1;      // interior left of the edges (counter-clockwise) or right
            _tol = 1e-9 * Math.Max(scale, 1);

            List<WEdge> wedges = new List<WEdge>();     // edges without length get no face
            for (int i = 0; i < n; i++)
            {
                Edge e = edges[i];
                if (e.machine == null || e.machine.angle >= Math.PI / 2 - 1e-9 || e.machine.angle < 0)
                    throw new ArgumentException("edge " + i + " has no roof slope");
                double len = Math.Sqrt(Math.Pow(e.end.x - e.start.x, 2) + Math.Pow(e.end.y - e.start.y, 2));
                if (len <= _tol)
                    continue;
                WEdge w = new WEdge { face = i, ax = e.start.x, ay = e.start.y };
                w.ux = (e.end.x - e.start.x) / len;
                w.uy = (e.end.y - e.start.y) / len;
                w.nx = -w.uy * side;
                w.ny = w.ux * side;
                w.speed = Math.Tan(e.machine.angle);
                wedges.Add(w);
                double cos = Math.Cos(e.machine.angle), sin = Math.Sin(e.machine.angle);
                e.linearForm = new LinearForm3D(-w.nx * cos, -w.ny * cos, sin, (w.nx * w.ax + w.ny * w.ay) * cos);
            }

            _arcs = new List<Point3d[]>[n];
            for (int i = 0; i < n; i++)
                _arcs[i] = new List<Point3d[]>();

            if (wedges.Count < 3)
                throw new ArgumentException("an outline needs three edges");
            List<WVertex> first = new List<WVertex>();
            for (int i = 0; i < wedges.Count; i++)
                first.Add(NewVertex(wedges[i].ax, wedges[i].ay, 0, wedges[(i + wedges.Count - 1) % wedges.Count], wedges[i]));
            List<List<WVertex>> loops = new List<List<WVertex>> { first };

            for (int guard = 0; loops.Count > 0; guard++)
            {
                if (guard > 100 + 20 * n * n)
                    throw new InvalidOperationException("the skeleton does not converge");
                List<WVertex> loop = loops[loops.Count - 1];
                double now = loop[0].t0;
                foreach (WVertex v in loop)
                    now = Math.Max(now, v.t0);
                if (loop.Count < 3 || Math.Abs(LoopArea(loop, now)) <= _tol * scale)
                {
                    Close(loop, now);
                    loops.RemoveAt(loops.Count - 1);
                    continue;
                }
                loops.RemoveAt(loops.Count - 1);
                loops.AddRange(Step(loop, now, side));
            }

            LinkedHashMap faces = new LinkedHashMap();
            for (int i = 0; i < n; i++)
            {
                Output.Face face = new Output.Face { edge = edges[i], points = new LoopL() };
                if (wedges.Exists(w => w.face == i))
                    face.points.add(Chain(edges[i], _arcs[i]));
                faces.put(edges[i], face);
            }
            output = new Output { faces = faces };
        }

        private WVertex NewVertex(double x, double y, double t, WEdge inEdge, WEdge outEdge)
        {
            WVertex v = new WVertex { px = x, py = y, t0 = t, sx = x, sy = y, sz = t, inEdge = inEdge, outEdge = outEdge };
            // the vertex stays on both moving lines: n·v = speed for each
            double det = inEdge.nx * outEdge.ny - inEdge.ny * outEdge.nx;
            if (Math.Abs(det) < 1e-9)
            {
                v.vx = (inEdge.nx * inEdge.speed + outEdge.nx * outEdge.speed) / 2;
                v.vy = (inEdge.ny * inEdge.speed + outEdge.ny * outEdge.speed) / 2;
            }
            else
            {
                v.vx = (inEdge.speed * outEdge.ny - outEdge.speed * inEdge.ny) / det;
                v.vy = (inEdge.nx * outEdge.speed - outEdge.nx * inEdge.speed) / det;
            }
            return v;
        }

        private double LoopArea(List<WVertex> loop, double t)
        {
            double a = 0;
            for (int i = 0; i < loop.Count; i++)
            {
                WVertex p = loop[i], q = loop[(i + 1) % loop.Count];
                a += p.X(t) * q.Y(t) - q.X(t) * p.Y(t);
            }
            return a / 2;
        }

        // ends the trace of a vertex at height t: the segment bounds the faces on both its sides
        private void EndTrace(WVertex v, double t)
        {
            AddArc(v.inEdge.face, v.sx, v.sy, v.sz, v.X(t), v.Y(t), t);
            AddArc(v.outEdge.face, v.sx, v.sy, v.sz, v.X(t), v.Y(t), t);
        }

        private void AddArc(int face, double x1, double y1, double z1, double x2, double y2, double z2)
        {
            if (Math.Abs(x1 - x2) + Math.Abs(y1 - y2) + Math.Abs(z1 - z2) > _tol)
                _arcs[face].Add(new[] { new Point3d(x1, y1, z1), new Point3d(x2, y2, z2) });
        }

        // a wavefront without area: its vertices stop and its edges are the top lines (ridges) of their faces
        private void Close(List<WVertex> loop, double t)
        {
            for (int i = 0; i < loop.Count; i++)
            {
                WVertex v = loop[i], w = loop[(i + 1) % loop.Count];
                EndTrace(v, t);
                if (loop.Count > 1)
                    AddArc(v.outEdge.face, v.X(t), v.Y(t), t, w.X(t), w.Y(t), t);
            }
        }

        // finds the next event of a wavefront and returns the wavefront(s) after it
        private List<List<WVertex>> Step(List<WVertex> loop, double now, double side)
        {
            int count = loop.Count;
            double best = double.MaxValue;
            int edgeAt = -1, splitAt = -1, splitEdge = -1;
            for (int k = 0; k < count; k++)
            {
                WVertex a = loop[k], b = loop[(k + 1) % count];
                WEdge e = a.outEdge;
                double len = e.ux * (b.X(now) - a.X(now)) + e.uy * (b.Y(now) - a.Y(now));
                double rate = e.ux * (b.vx - a.vx) + e.uy * (b.vy - a.vy);
                if (rate < -1e-12)
                {
                    double t = now + Math.Max(0, -len / rate);
                    if (t < best)
                    {
                        best = t;
                        edgeAt = k;
                    }
                }
            }
            double bestSplit = double.MaxValue;
            for (int k = 0; k < count; k++)
            {
                WVertex v = loop[k];
                if ((v.inEdge.ux * v.outEdge.uy - v.inEdge.uy * v.outEdge.ux) * side > -1e-9)
                    continue;   // not a reflex vertex
                for (int m = 0; m < count; m++)
                {
                    WVertex x = loop[m], y = loop[(m + 1) % count];
                    WEdge e = x.outEdge;
                    if (e == v.inEdge || e == v.outEdge || x == v || y == v)
                        continue;
                    double denom = e.speed - (e.nx * v.vx + e.ny * v.vy);
                    if (denom <= 1e-12)
                        continue;
                    double ahead = e.nx * (v.X(now) - e.ax) + e.ny * (v.Y(now) - e.ay) - e.speed * now;
                    if (ahead < -_tol)
                        continue;
                    double t = now + Math.Max(0, ahead) / denom;
                    if (t >= bestSplit || t >= best)
                        continue;
                    double segment = e.ux * (y.X(t) - x.X(t)) + e.uy * (y.Y(t) - x.Y(t));
                    double along = e.ux * (v.X(t) - x.X(t)) + e.uy * (v.Y(t) - x.Y(t));
                    if (segment <= _tol || along < -_tol || along > segment + _tol)
                        continue;
                    bestSplit = t;
                    splitAt = k;
                    splitEdge = m;
                }
            }

            List<List<WVertex>> result = new List<List<WVertex>>();
            if (splitAt >= 0 && bestSplit < best)
            {
                double t = bestSplit;
                WVertex v = loop[splitAt];
                WEdge e = loop[splitEdge].outEdge;
                EndTrace(v, t);
                List<WVertex> one = new List<WVertex> { NewVertex(v.X(t), v.Y(t), t, v.inEdge, e) };
                for (int i = (splitEdge + 1) % count; i != splitAt; i = (i + 1) % count)
                    one.Add(loop[i]);
                List<WVertex> two = new List<WVertex> { NewVertex(v.X(t), v.Y(t), t, e, v.outEdge) };
                for (int i = (splitAt + 1) % count; i != (splitEdge + 1) % count; i = (i + 1) % count)
                    two.Add(loop[i]);
                result.Add(one);
                result.Add(two);
            }
            else if (edgeAt >= 0)
            {
                double t = best;
                WVertex a = loop[edgeAt], b = loop[(edgeAt + 1) % count];
                EndTrace(a, t);
                EndTrace(b, t);
                WVertex c = NewVertex((a.X(t) + b.X(t)) / 2, (a.Y(t) + b.Y(t)) / 2, t, a.inEdge, b.outEdge);
                List<WVertex> next = new List<WVertex>(loop);
                next[edgeAt] = c;
                next.Remove(b);
                result.Add(next);
            }
            else
                throw new InvalidOperationException("the wavefront does not shrink");
            return result;
        }

        // the face of an edge: its start and end, then along the traced segments back to the start
        private Loop Chain(Edge edge, List<Point3d[]> arcs)
        {
            Loop loop = new Loop();
            Point3d start = new Point3d(edge.start.x, edge.start.y, 0);
            Point3d current = new Point3d(edge.end.x, edge.end.y, 0);
            loop.append(start);
            List<Point3d[]> open = new List<Point3d[]>(arcs);
            double join = 1e-6 * Math.Max(1, Math.Abs(edge.start.x) + Math.Abs(edge.start.y) + Math.Abs(edge.end.x) + Math.Abs(edge.end.y));
            while (!Same(current, start, join))
            {
                loop.append(current);
                int found = open.FindIndex(a => Same(a[0], current, join) || Same(a[1], current, join));
                if (found < 0)
                    throw new InvalidOperationException("face of edge is not closed");
                current = Same(open[found][0], current, join) ? open[found][1] : open[found][0];
                open.RemoveAt(found);
            }
            return loop;
        }

        private static bool Same(Point3d p, Point3d q, double tol)
        {
            return Math.Abs(p.x - q.x) <= tol && Math.Abs(p.y - q.y) <= tol && Math.Abs(p.z - q.z) <= tol;
        }
    }
}
