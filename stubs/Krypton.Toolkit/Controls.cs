// Stand-in for the controls of the Krypton toolkit (ComponentFactory.Krypton.Toolkit), which no registry serves:
// each is the standard Windows Forms control with the Krypton members the forms use. Values.Text is the shown text;
// ButtonSpecs show as tool strip buttons; controls the designers cast to ISupportInitialize implement it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class KryptonForm : Form
    {
        private readonly ToolStrip _buttonStrip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top };
        private readonly ToolStripLabel _caption = new ToolStripLabel();

        public KryptonForm()
        {
            _buttonStrip.Items.Add(_caption);
            ButtonSpecs = new ButtonSpecCollection(_buttonStrip);
        }

        /// <summary>Buttons of the caption bar; they show beside the form's text in a strip along the top of the form.</summary>
        public ButtonSpecCollection ButtonSpecs { get; }

        protected override void OnTextChanged(EventArgs e)
        {
            _caption.Text = Text;
            base.OnTextChanged(e);
        }

        protected override void OnLoad(EventArgs e)
        {
            // Added last, so it docks above everything the designer docked at the top.
            if (ButtonSpecs.Count > 0 && _buttonStrip.Parent == null)
                Controls.Add(_buttonStrip);
            base.OnLoad(e);
        }
    }

    public class KryptonPanel : Panel, ISupportInitialize
    {
        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }

    public class KryptonLabel : Label
    {
        public KryptonLabel()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }

        public PaletteNode StateCommon { get; } = new PaletteNode();

        public LabelStyle LabelStyle { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            Color textColor = StateCommon.ShortText.Color1;
            if (!textColor.IsEmpty && ForeColor != textColor)
                ForeColor = textColor;
            base.OnPaint(e);
        }
    }

    public class KryptonButton : Button
    {
        public KryptonButton()
        {
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }

        public PaletteNode StateCommon { get; } = new PaletteNode();

        public ButtonStyle ButtonStyle { get; set; }
    }

    /// <summary>A button with a drop-down arrow: the main part runs the command, the arrow drops down the menu.</summary>
    public class KryptonDropButton : Button
    {
        private const int ArrowWidth = 16;
        private bool _onArrow;

        public KryptonDropButton()
        {
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }

        public KryptonCommand KryptonCommand { get; set; }

        public KryptonContextMenu KryptonContextMenu { get; set; }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            _onArrow = e.X >= Width - ArrowWidth;
            base.OnMouseDown(e);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if ((_onArrow || KryptonCommand == null) && KryptonContextMenu != null)
                KryptonContextMenu.Show(this, new Point(0, Height));
            else if (KryptonCommand != null)
                KryptonCommand.PerformExecute();
            _onArrow = false;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int x = Width - ArrowWidth / 2, y = Height / 2;
            using (Brush brush = new SolidBrush(Enabled ? ForeColor : SystemColors.GrayText))
                e.Graphics.FillPolygon(brush, new[] { new Point(x - 4, y - 2), new Point(x + 4, y - 2), new Point(x, y + 2) });
        }
    }

    public class KryptonCheckBox : CheckBox
    {
        public KryptonCheckBox()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }

        public PaletteNode StateCommon { get; } = new PaletteNode();
    }

    /// <summary>A toggle button; Checked has changed when Click is raised.</summary>
    public class KryptonCheckButton : CheckBox
    {
        public KryptonCheckButton()
        {
            Appearance = Appearance.Button;
            TextAlign = ContentAlignment.MiddleCenter;
            Values = new ContentValues(this);
        }

        public ContentValues Values { get; }
    }

    public class KryptonComboBox : ComboBox, ISupportInitialize
    {
        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }

    public class KryptonNumericUpDown : NumericUpDown
    {
    }

    public class KryptonTextBox : TextBox
    {
    }

    public class KryptonTrackBar : TrackBar
    {
        public PaletteBackStyle BackStyle { get; set; }

        public bool DrawBackground { get; set; }

        public PaletteTrackBarSize TrackBarSize { get; set; }
    }

    /// <summary>A group box whose Panel holds the content and whose caption is Values.Heading.</summary>
    public class KryptonGroupBox : GroupBox, ISupportInitialize
    {
        private PaletteBorderStyle _groupBorderStyle;

        public KryptonGroupBox()
        {
            Panel = new KryptonPanel { Dock = DockStyle.Fill };
            Controls.Add(Panel);
            Values = new HeaderValues(ShowCaption, null);
        }

        public KryptonPanel Panel { get; }

        public HeaderValues Values { get; }

        public double CaptionOverlap { get; set; }

        public PaletteBorderStyle GroupBorderStyle
        {
            get { return _groupBorderStyle; }
            set { _groupBorderStyle = value; ShowCaption(); }
        }

        private void ShowCaption()
        {
            Text = _groupBorderStyle == PaletteBorderStyle.GroupBoxNoHeading ? string.Empty : Values.Caption;
        }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }

    /// <summary>A header bar: the heading on the left, the ButtonSpecs as buttons on the right.</summary>
    public class KryptonHeader : ToolStrip
    {
        private readonly ToolStripLabel _heading = new ToolStripLabel();

        public KryptonHeader()
        {
            GripStyle = ToolStripGripStyle.Hidden;
            Items.Add(_heading);
            Values = new HeaderValues(() => _heading.Text = Values.Caption, new Bitmap(16, 16));
            ButtonSpecs = new ButtonSpecCollection(this);
        }

        public HeaderValues Values { get; }

        public ButtonSpecCollection ButtonSpecs { get; }

        public bool AllowButtonSpecToolTips
        {
            get { return ShowItemToolTips; }
            set { ShowItemToolTips = value; }
        }
    }

    public class KryptonDataGridView : DataGridView
    {
        /// <summary>Menu shown on a right click into the grid.</summary>
        public KryptonContextMenu KryptonContextMenu { get; set; }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button == MouseButtons.Right && KryptonContextMenu != null)
                KryptonContextMenu.Show(this, e.Location);
        }
    }

    public class KryptonDataGridViewTextBoxColumn : DataGridViewTextBoxColumn
    {
    }

    public class KryptonDataGridViewCheckBoxColumn : DataGridViewCheckBoxColumn
    {
    }
}
