/*
 * Hosts a CanvasCtrl line editor inside a panel and converts between its drawing model and a
 * ClipperPolygon. Setting Polygon builds a new DataModel whose first layer holds one Line per ring
 * edge, with coordinates divided by the polygon's Resolution, and hands that model to the canvas.
 * Reading Polygon walks that layer's lines back into integer rings, starting a new ring whenever a
 * line ends on the current ring's first point. The data model must exist before the canvas,
 * because the canvas is constructed around it. When a container is given, the panel adds itself to
 * that container and copies the container's size on every resize.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Clipper;
using Canvas;
using Canvas.DrawTools;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    public class DrawingCanvas : KryptonPanel, ICanvasOwner
    {
        /// <summary>
        /// Parent whose size this panel copies; it is set only by the constructor that takes a
        /// container, so AdjustSize needs that constructor.
        /// </summary>
        private Control _container;

        private CanvasCtrl _canvas;

        /// <summary>
        /// Model shown by the canvas; the Polygon setter replaces it as a whole.
        /// </summary>
        private DataModel _data;


        Color _drawColor = Color.Blue;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Constructor
        /// </summary>
        public DrawingCanvas()
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();
            this.InitComponent();
        }

        public DrawingCanvas(Control container)
        {
            this._container = container;
            this._container.SizeChanged += new EventHandler(_container_SizeChanged);
            this._container.Controls.Add(this);
            // Sizes the panel to the container at once, before any resize event occurs.
            this.AdjustSize();

            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();
            this.InitComponent();
        }

        private void _container_SizeChanged(object sender, EventArgs e)
        {
            this.AdjustSize();
        }

        public void AdjustSize()
        {
            this.Width = this._container.Width;
            this.Height = this._container.Height;
        }

        private void InitComponent()
        {
            this._data = this.InitData();

            this.InitCanvas();
            this.Controls.Add(this._canvas);
        }

        private void InitCanvas()
        {
            this._canvas = new CanvasCtrl(this, this._data);
            this._canvas.Dock = DockStyle.Fill;
            this._canvas.SetCenter(this._data.CenterPoint);
            // Layer 0 becomes the layer being edited, which is the same layer the polygon
            // conversions write and read.
            this._data.ActiveLayer = this._data.Layers[0] as ICanvasLayer;
            this._canvas.DoInvalidate(true);
        }

        private DataModel InitData()
        {
            DataModel model = new DataModel();
            model.AddDrawTool("lines", new LineEdit(false));

            return model;
        }

        private DataModel PolygonToModel(ClipperPolygon poly)
        {
            DataModel model = this.InitData();

            DrawingLayer layer = (DrawingLayer)model.Layers[0];


            // Ring coordinates are integers scaled by Resolution, and dividing by it gives canvas
            // units: with Resolution 100, the point (250, -50) becomes (2.5, -0.5).
            int mul = poly.Resolution;
            Line line;
            for (int j = 0; j < poly.PolyCount; j++)
            {
                // Each ring needs at least one point, because its first point is read without a
                // check.
                IntPoint first = poly.PolyPoly[j][0];
                IntPoint prev = first;
                // Emits one line per pair of neighbouring points, so for a ring A, B, C this loop
                // adds AB and BC.
                for (int i = 1; i < poly.PolyPoly[j].Count; i++)
                {
                    IntPoint actual = poly.PolyPoly[j][i];
                    line = new Line(new UnitPoint((double)prev.X / mul, (double)prev.Y / mul),
                         new UnitPoint((double)actual.X / mul, (double)actual.Y / mul), 1, _drawColor);
                    line.UseLayerColor = false;
                    model.AddObject(layer, line);
                    prev = actual;
                }
                // The closing line back to the first point (CA in that example) is added last, and
                // its end point is what ModelToPolygon uses to detect the end of a ring. A
                // one-point ring gives a zero-length line here.
                line = new Line(new UnitPoint((double)prev.X / mul, (double)prev.Y / mul),
                    new UnitPoint((double)first.X / mul, (double)first.Y / mul), 1, _drawColor);
                line.UseLayerColor = false;
                model.AddObject(layer, line);
            }
            return model;
        }

        /// <summary>
        /// Rebuilds rings from the lines of the first layer of this._data, in the order they were
        /// added. Each line contributes its start point multiplied by Resolution and truncated
        /// toward zero by the long cast.
        /// </summary>
        private ClipperPolygon ModelToPolygon(DataModel model)
        {
            ClipperPolygon res = new ClipperPolygon();
            int mul = res.Resolution;
            List<IntPoint> lp = new List<IntPoint>();
            UnitPoint first = new UnitPoint();
            DrawingLayer layer = (DrawingLayer)this._data.Layers[0];
            foreach (IDrawObject obj in layer.Objects)
            {
                if (obj is Line)
                {
                    Line l = (Line)obj;
                    // The first line of each ring fixes the point that closes that ring.
                    if (lp.Count == 0)
                        first = l.P1;
                    // Example: lines AB, BC, CA give the points A, B, C, and because CA ends at A,
                    // the ring [A, B, C] is stored.
                    lp.Add(new IntPoint((long)(l.P1.X * mul), (long)(l.P1.Y * mul)));
                    if (l.P2.Equals(first)) // line back to the ring's first point: the ring is closed
                    {
                        res.PolyPoly.Add(lp);
                        lp = new List<IntPoint>();
                    }
                }
            }
            // Points left after the last closing line form a final, open ring.
            if (lp.Count > 0)
                res.PolyPoly.Add(lp);
            return res;
        }

        public ClipperPolygon Polygon
        {
            get { return this.ModelToPolygon(this._data); }
            set
            {
                // The new model replaces the old one in both this panel and the canvas, and then a
                // repaint is requested.
                this._data = PolygonToModel(value);
                this._canvas.Model = this._data;
                this._canvas.Invalidate();
            }
        }

        #region ICanvasOwner Members

        /// <summary>
        /// Position and snap updates from the canvas are accepted and ignored.
        /// </summary>
        public void SetPositionInfo(Canvas.UnitPoint unitpos)
        {
            
        }

        public void SetSnapInfo(Canvas.ISnapPoint snap)
        {
            
        }

        #endregion


		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion
	}
}
