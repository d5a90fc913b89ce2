// Stand-in for GeoModel3D.GeoModel3DControl, the program's 3D view of the building (a WPF renderer that is not part
// of this source). This plain control keeps the triangles, colours and zoom it is given and paints the triangles flat,
// seen from the south-west and 30 degrees above, farthest first; zoom 1 fits the whole model into the control.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Media.Media3D;

namespace GeoModel3D
{
    public class GeoModel3DControl : Control
    {
        private static readonly double Elevation = Math.PI / 6;
        private const double ZoomStep = 1.25;
        private readonly List<Face> _triangles = new List<Face>();
        /// <summary>Magnification; 1 shows the whole model.</summary>
        private double _zoom = 1;

        public GeoModel3DControl()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
            BackColor = Color.White;
        }

        public void Clear()
        {
            _triangles.Clear();
            Invalidate();
        }

        /// <summary>
        /// Adds triangles (each 3 points, as triangulation gives them) in one colour with an opacity from 0 to 1.
        /// The element they belong to (tag) is not needed here: this view does not pick elements.
        /// </summary>
        public void AddTriangles(IEnumerable triangles, Color color, double opacity, object tag)
        {
            if (triangles == null)
                return;
            Color shade = Color.FromArgb((int)Math.Round(Math.Max(0, Math.Min(1, opacity)) * 255), color);
            foreach (IEnumerable<Point3D> triangle in triangles)
                _triangles.Add(new Face { Points = triangle.ToArray(), Color = shade });
            Invalidate();
        }

        public void ZoomIn()
        {
            _zoom *= ZoomStep;
            Invalidate();
        }

        public void ZoomOut()
        {
            _zoom /= ZoomStep;
            Invalidate();
        }

        /// <summary>Shows the whole model.</summary>
        public void ZoomExtents()
        {
            _zoom = 1;
            Invalidate();
        }

        private static PointF Project(Point3D p, out double depth)
        {
            double c = Math.Sqrt(0.5), sin = Math.Sin(Elevation), cos = Math.Cos(Elevation);
            // Looking north-east and down: right = (c, -c, 0), up = (c*sin, c*sin, cos), view = (c*cos, c*cos, -sin).
            depth = c * cos * (p.X + p.Y) - sin * p.Z;
            return new PointF((float)(c * (p.X - p.Y)), (float)-(c * sin * (p.X + p.Y) + cos * p.Z));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_triangles.Count == 0)
                return;
            var projected = _triangles.Select(t =>
            {
                double depth, sum = 0;
                PointF[] points = t.Points.Select(p => { PointF q = Project(p, out depth); sum += depth; return q; }).ToArray();
                return new { Points = points, Depth = sum / Math.Max(1, points.Length), t.Color };
            }).Where(t => t.Points.Length >= 3).OrderByDescending(t => t.Depth).ToList();
            if (projected.Count == 0)
                return;
            float minX = projected.Min(t => t.Points.Min(p => p.X)), maxX = projected.Max(t => t.Points.Max(p => p.X));
            float minY = projected.Min(t => t.Points.Min(p => p.Y)), maxY = projected.Max(t => t.Points.Max(p => p.Y));
            float scale = (float)(Math.Min((Width - 20) / Math.Max(maxX - minX, 1e-6f), (Height - 20) / Math.Max(maxY - minY, 1e-6f)) * _zoom);
            e.Graphics.TranslateTransform(Width / 2f, Height / 2f);
            e.Graphics.ScaleTransform(scale, scale);
            e.Graphics.TranslateTransform(-(minX + maxX) / 2, -(minY + maxY) / 2);
            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            foreach (var triangle in projected)
            {
                using (Brush brush = new SolidBrush(triangle.Color))
                    e.Graphics.FillPolygon(brush, triangle.Points);
                using (Pen pen = new Pen(Color.FromArgb(triangle.Color.A, ControlPaint.Dark(triangle.Color)), 0))
                    e.Graphics.DrawPolygon(pen, triangle.Points);
            }
        }

        private class Face
        {
            public Point3D[] Points;
            public Color Color;
        }
    }
}
