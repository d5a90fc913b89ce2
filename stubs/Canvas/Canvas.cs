// Stand-in for the drawing-canvas library (namespaces Canvas and Canvas.DrawTools) that FreeFormDraw and
// DrawingCanvas use: a model of layers holding lines, and a control that draws them. Only the members they call.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;

namespace Canvas
{
    public struct UnitPoint
    {
        public UnitPoint(double x, double y)
        {
            X = x;
            Y = y;
        }

        public double X { get; set; }
        public double Y { get; set; }
    }

    public interface ISnapPoint
    {
    }

    public interface IDrawObject
    {
        void Draw(Graphics g, UnitPoint center);
    }

    public interface ICanvasOwner
    {
        void SetPositionInfo(UnitPoint unitpos);
        void SetSnapInfo(ISnapPoint snap);
    }

    public interface ICanvasLayer
    {
        IEnumerable<IDrawObject> Objects { get; }
    }

    public class DrawingLayer : ICanvasLayer
    {
        internal readonly List<IDrawObject> objects = new List<IDrawObject>();

        public IEnumerable<IDrawObject> Objects
        {
            get { return objects; }
        }
    }

    /// <summary>Layers of drawing objects and the drawing tools offered on them</summary>
    public class DataModel
    {
        private readonly Dictionary<string, object> _tools = new Dictionary<string, object>();
        private readonly ICanvasLayer[] _layers = { new DrawingLayer() };

        public ICanvasLayer[] Layers
        {
            get { return _layers; }
        }

        public ICanvasLayer ActiveLayer { get; set; }

        /// <summary>Center of the lines of all layers (the origin while there are none)</summary>
        public UnitPoint CenterPoint
        {
            get
            {
                double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
                foreach (ICanvasLayer layer in _layers)
                    foreach (DrawTools.Line line in layer.Objects.OfType<DrawTools.Line>())
                        foreach (UnitPoint p in new[] { line.P1, line.P2 })
                        {
                            minX = Math.Min(minX, p.X);
                            minY = Math.Min(minY, p.Y);
                            maxX = Math.Max(maxX, p.X);
                            maxY = Math.Max(maxY, p.Y);
                        }
                return minX > maxX ? new UnitPoint(0, 0) : new UnitPoint((minX + maxX) / 2, (minY + maxY) / 2);
            }
        }

        public void AddDrawTool(string key, object tool)
        {
            _tools[key] = tool;
        }

        public void AddObject(ICanvasLayer layer, IDrawObject drawObject)
        {
            ((DrawingLayer)layer).objects.Add(drawObject);
        }
    }

    /// <summary>Control drawing the objects of its model's layers around a center point</summary>
    public class CanvasCtrl : Control
    {
        private readonly ICanvasOwner _owner;
        private UnitPoint _center;

        public CanvasCtrl(ICanvasOwner owner, DataModel model)
        {
            _owner = owner;
            Model = model;
            DoubleBuffered = true;
        }

        public DataModel Model { get; set; }

        public void SetCenter(UnitPoint center)
        {
            _center = center;
        }

        public void DoInvalidate(bool dragging)
        {
            Invalidate();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            _owner.SetPositionInfo(new UnitPoint(e.X - Width / 2.0 + _center.X, Height / 2.0 - e.Y + _center.Y));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.TranslateTransform(Width / 2f, Height / 2f);
            foreach (ICanvasLayer layer in Model.Layers)
                foreach (IDrawObject drawObject in layer.Objects)
                    drawObject.Draw(e.Graphics, _center);
        }
    }
}

namespace Canvas.DrawTools
{
    /// <summary>Tool drawing connected lines (or single lines)</summary>
    public class LineEdit
    {
        public LineEdit(bool singleLine)
        {
            SingleLine = singleLine;
        }

        public bool SingleLine { get; private set; }
    }

    public class Line : IDrawObject
    {
        public Line(UnitPoint p1, UnitPoint p2, float width, Color color)
        {
            P1 = p1;
            P2 = p2;
            Width = width;
            Color = color;
        }

        public UnitPoint P1 { get; set; }
        public UnitPoint P2 { get; set; }
        public float Width { get; set; }
        public Color Color { get; set; }
        public bool UseLayerColor { get; set; }

        public void Draw(Graphics g, UnitPoint center)
        {
            using (Pen pen = new Pen(UseLayerColor ? Color.Black : Color, Width))
                g.DrawLine(pen, (float)(P1.X - center.X), (float)(center.Y - P1.Y), (float)(P2.X - center.X), (float)(center.Y - P2.Y));
        }
    }
}
