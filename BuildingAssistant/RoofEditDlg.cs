/*
 * Dialog for editing the roof angle of each edge of a Shape, with a live 2D preview of the
 * resulting roof planes. The edge spinner selects an edge by a 1-based index, and the angle
 * spinner writes that edge's value into Shape.RoofAngles. The gable check box sets the selected
 * edge's angle to 90, and the pitch-roof check box sets every other edge to 90. The
 * switchThroughOnly flag is raised while controls are filled from the shape, so the guarded
 * handlers skip writing back. DrawRoof rebuilds the Roof when angles change, outlines its planes,
 * highlights the selected plane and overlays a north arrow before rendering a bitmap through
 * Globals.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using System.Drawing.Drawing2D;
using System.Windows.Media.Media3D;


namespace NorriRio
{
    public class RoofEditDlg : KryptonForm
    {
        private System.ComponentModel.IContainer components;
        private KryptonPanel kryptonPanel;
        private KryptonLabel lEdgeAngle;
        private KryptonLabel lEdgeIndex;
        internal KryptonNumericUpDown nudEdgeAngle;
        internal KryptonNumericUpDown nudEdgeIndex;
        private PictureBox pbPreview;
        private KryptonButton btOK;
        private KryptonCheckBox cbGable;
        private KryptonCheckBox cbPitchRoof;

        private Shape _Shape;
        private Globals _globals;
        private Roof _roof;
        /// <summary>
        /// True while control values are being set by code; while it is set,
        /// nudEdgeAngle_ValueChanged and cbPitchRoof_CheckedChanged change nothing.
        /// </summary>
        private bool switchThroughOnly;
        /// <summary>
        /// Angle restored when gable or pitch roof is switched off.
        /// </summary>
        private decimal _mainRoofAngle = 0;
        /// <summary>
        /// Rotation in degrees applied to the north arrow in the preview.
        /// </summary>
        private double _northDirection;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code


        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NorriRio.RoofEditDlg));
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.cbPitchRoof = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.cbGable = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.btOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.pbPreview = new System.Windows.Forms.PictureBox();
            this.lEdgeAngle = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudEdgeAngle = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lEdgeIndex = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudEdgeIndex = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPreview)).BeginInit();
            this.SuspendLayout();
            // 
            // kryptonPanel
            // 
            this.kryptonPanel.Controls.Add(this.cbPitchRoof);
            this.kryptonPanel.Controls.Add(this.cbGable);
            this.kryptonPanel.Controls.Add(this.btOK);
            this.kryptonPanel.Controls.Add(this.pbPreview);
            this.kryptonPanel.Controls.Add(this.lEdgeAngle);
            this.kryptonPanel.Controls.Add(this.nudEdgeAngle);
            this.kryptonPanel.Controls.Add(this.lEdgeIndex);
            this.kryptonPanel.Controls.Add(this.nudEdgeIndex);
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // cbPitchRoof
            // 
            resources.ApplyResources(this.cbPitchRoof, "cbPitchRoof");
            this.cbPitchRoof.Name = "cbPitchRoof";
            this.cbPitchRoof.Values.Text = resources.GetString("cbPitchRoof.Values.Text");
            this.cbPitchRoof.CheckedChanged += new System.EventHandler(this.cbPitchRoof_CheckedChanged);
            // 
            // cbGable
            // 
            resources.ApplyResources(this.cbGable, "cbGable");
            this.cbGable.Name = "cbGable";
            this.cbGable.Values.Text = resources.GetString("cbGable.Values.Text");
            this.cbGable.CheckedChanged += new System.EventHandler(this.cbGable_CheckedChanged);
            // 
            // btOK
            // 
            resources.ApplyResources(this.btOK, "btOK");
            this.btOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btOK.Name = "btOK";
            this.btOK.Values.Text = resources.GetString("btOK.Values.Text");
            // 
            // pbPreview
            // 
            resources.ApplyResources(this.pbPreview, "pbPreview");
            this.pbPreview.Name = "pbPreview";
            this.pbPreview.TabStop = false;
            this.pbPreview.SizeChanged += new System.EventHandler(this.pbPreview_SizeChanged);
            // 
            // lEdgeAngle
            // 
            resources.ApplyResources(this.lEdgeAngle, "lEdgeAngle");
            this.lEdgeAngle.Name = "lEdgeAngle";
            this.lEdgeAngle.Values.Text = resources.GetString("lEdgeAngle.Values.Text");
            // 
            // nudEdgeAngle
            // 
            resources.ApplyResources(this.nudEdgeAngle, "nudEdgeAngle");
            this.nudEdgeAngle.DecimalPlaces = 2;
            this.nudEdgeAngle.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.nudEdgeAngle.Maximum = new decimal(new int[] {
            90,
            0,
            0,
            0});
            this.nudEdgeAngle.Minimum = new decimal(new int[] {
            2,
            0,
            0,
            0});
            this.nudEdgeAngle.Name = "nudEdgeAngle";
            this.nudEdgeAngle.Value = new decimal(new int[] {
            30,
            0,
            0,
            0});
            this.nudEdgeAngle.ValueChanged += new System.EventHandler(this.nudEdgeAngle_ValueChanged);
            // 
            // lEdgeIndex
            // 
            resources.ApplyResources(this.lEdgeIndex, "lEdgeIndex");
            this.lEdgeIndex.Name = "lEdgeIndex";
            this.lEdgeIndex.Values.Text = resources.GetString("lEdgeIndex.Values.Text");
            // 
            // nudEdgeIndex
            // 
            resources.ApplyResources(this.nudEdgeIndex, "nudEdgeIndex");
            this.nudEdgeIndex.Maximum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudEdgeIndex.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudEdgeIndex.Name = "nudEdgeIndex";
            this.nudEdgeIndex.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudEdgeIndex.ValueChanged += new System.EventHandler(this.nudEdgeIndex_ValueChanged);
            // 
            // RoofEditDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.kryptonPanel);
            this.Name = "RoofEditDlg";
            this.ShowIcon = false;
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            this.kryptonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPreview)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion



        /// <summary>
        /// Loads edge 1 into the controls with switchThroughOnly raised, then draws once with a
        /// freshly built roof.
        /// </summary>
        public RoofEditDlg(ref Shape shape, Globals globals, decimal mainAngle, double northDirection = 90)
        {
            switchThroughOnly = true;
            this.InitializeComponent();
            this._northDirection = northDirection;
            this._Shape = shape;
            this._globals = globals;
            // The edge index range becomes 1 to shape.EdgeCount(0).
            this.nudEdgeIndex.Maximum = shape.EdgeCount(0);
            this.nudEdgeAngle.Value = Convert.ToDecimal(this._Shape.RoofAngles[0]);
            this.cbGable.Checked = this._Shape.RoofAngles[0] == 90;
            this._mainRoofAngle = mainAngle;

            int count = 0;
            foreach( double d in this._Shape.RoofAngles)
            {
                if( d == 90)
                {
                    count++;
                }
            }
            // Pitch roof is shown as checked when all angles but one are 90, for example [90, 35,
            // 90, 90].
            this.cbPitchRoof.Checked = (count == this._Shape.RoofAngles.Count-1);

            switchThroughOnly = false;
            DrawRoof();
        }

        private void nudEdgeIndex_ValueChanged(object sender, EventArgs e)
        {
            switchThroughOnly = true;
            // The index is 1-based, so edge 3 reads RoofAngles[2]. The flag keeps these control
            // updates from being written back into the shape.
            this.nudEdgeAngle.Value = Convert.ToDecimal(this._Shape.RoofAngles[Convert.ToInt32(nudEdgeIndex.Value - 1)]);
            this.cbGable.Checked = this.nudEdgeAngle.Value == 90;
            switchThroughOnly = false;
            // The angles are unchanged, so the existing roof is reused and only the highlighted
            // plane moves.
            DrawRoof(false);
        }

        private void nudEdgeAngle_ValueChanged(object sender, EventArgs e)
        {
            if (!switchThroughOnly)
            {
                this.cbGable.Checked = (this.nudEdgeAngle.Value == 90);
                // Stores the edited angle for the selected edge, then rebuilds the roof so the
                // preview reflects it.
                this._Shape.RoofAngles[Convert.ToInt32(this.nudEdgeIndex.Value) - 1] = Convert.ToDouble(this.nudEdgeAngle.Value);
                DrawRoof();
            }
        }

        private void DrawRoof(bool recalcuate = true)
        {
            GraphicsPath gpPitches = new GraphicsPath();
            GraphicsPath gpActivePitch = null;
            // A new Roof is built from the shape when recalculation is asked for or when no roof
            // exists yet.
            if (recalcuate || this._roof == null)
            {
                this._roof = new Roof(this._Shape);
                this._roof.RecalculateRoofPlanes();
            }

            List<RoofPlane> planes = this._roof.GetRoofPlanes(false);
            // Without planes, the previous preview image stays.
            if (planes == null)
                return;

            // Counts only planes that have points, so the plane matched to the edge index is the
            // n-th non-empty plane.
            int num = 1;
            foreach (RoofPlane rp in planes)
            {
                GraphicsPath gp = new GraphicsPath();
                if (rp.Points3D.Count > 0)
                {
                    Point3D from = rp.Points3D[0];
                    Point3D start = from;
                    for (int i = 1; i < rp.Points3D.Count; i++)
                    {
                        Point3D to = rp.Points3D[i];
                        gp.AddLine(P3P2(from), P3P2(to));
                        from = to;
                    }
                    gp.AddLine(P3P2(from), P3P2(start));

                    if (num == this.nudEdgeIndex.Value)
                    {
                        gpActivePitch = gp;
                    }
                    num++;
                    gpPitches.AddPath(gp, false);
                }
            }
            // The arrow is rotated by _northDirection degrees, scaled by a ten-thousandth of the
            // roof width (a width of 20000 gives factor 2), then moved to the centre of the roof
            // bounds, in that order.
            GraphicsPath northArrow = this._globals.GetNorthArrow();
            RectangleF boundnortharrow = northArrow.GetBounds();
            RectangleF boundsmain = gpPitches.GetBounds();
            Matrix translate = new Matrix();
            translate.RotateAt((float)_northDirection, new PointF(-boundnortharrow.Width / 2, 0));
            northArrow.Transform(translate);

            translate = new Matrix();
            float fact = ((boundsmain.Width / 1000) / 10);
            translate.Scale(fact, fact);
            northArrow.Transform(translate);

            translate = new Matrix();
            translate.Translate(boundsmain.Left + boundsmain.Width / 2, boundsmain.Top + boundsmain.Height / 2);
            northArrow.Transform(translate);
            if (gpActivePitch != null)
            {
                // When a plane is selected, the arrow is also appended into the highlighted path.
                gpActivePitch.AddPath(northArrow, false);
            }
            pbPreview.Image = _globals.Get2DGraphicsBitmap(pbPreview.Width, pbPreview.Height, gpPitches, gpActivePitch, northArrow);



        }

        /// <summary>
        /// Drops Z and rounds X and Y to the nearest integer; Convert.ToInt32 rounds halves to
        /// even, so 2.5 becomes 2.
        /// </summary>
        private Point P3P2(Point3D p)
        {
            return new Point(Convert.ToInt32(p.X), Convert.ToInt32(p.Y));
        }

        private void pbPreview_SizeChanged(object sender, EventArgs e)
        {
            // Redraws with recalculation so the bitmap matches the new box size.
            DrawRoof();
        }

        /// <summary>
        /// Checking gable sets the angle to 90, which the angle handler then stores. Unchecking
        /// restores the main roof angle only if the value is still 90.
        /// </summary>
        private void cbGable_CheckedChanged(object sender, EventArgs e)
        {
            if (cbGable.Checked)
            {
                this.nudEdgeAngle.Value = 90;
            }
            else
            {
                if (this.nudEdgeAngle.Value == 90)
                {
                    this.nudEdgeAngle.Value = this._mainRoofAngle;
                }
            }
            // Gable and pitch roof exclude each other; clearing the other box runs that box's own
            // handler.
            if (this.cbGable.Checked && this.cbPitchRoof.Checked)
            {
                this.cbPitchRoof.Checked = false;
            }
        }

        private void cbPitchRoof_CheckedChanged(object sender, EventArgs e)
        {
            if( this.switchThroughOnly)
            {
                return;
            }
            // Keeps the selected edge's angle and sets every other edge to 90: with 4 edges and
            // edge 2 at 35, this gives [90, 35, 90, 90].
            if (cbPitchRoof.Checked)
            {
                for( int i = 0; i < this._Shape.RoofAngles.Count; i++)
                {
                    if(i == this.nudEdgeIndex.Value-1)
                    {
                        this._Shape.RoofAngles[i] = Convert.ToDouble(this.nudEdgeAngle.Value);
                    }
                    else
                    {
                        this._Shape.RoofAngles[i] = 90;
                    }
                }

            }
            else
            {
                // Resets every edge to the main roof angle and shows that angle for the selected
                // edge.
                for( int i = 0; i < this._Shape.RoofAngles.Count;i++)
                {
                    this._Shape.RoofAngles[i] = Convert.ToDouble(this._mainRoofAngle);
                    if( i == this.nudEdgeIndex.Value-1)
                    {
                        this.nudEdgeAngle.Value = this._mainRoofAngle;
                    }
                    
                }
            }
            if (this.cbGable.Checked && this.cbPitchRoof.Checked)
            {
                this.cbGable.Checked = false;
            }
            DrawRoof();
        }
    }
}
