// Stand-in for the Values objects of the Krypton toolkit's controls (ComponentFactory.Krypton.Toolkit):
// Values.Text is the text the control shows; a header or group box shows its Heading (and Description).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class ContentValues
    {
        private readonly Control _owner;

        internal ContentValues(Control owner)
        {
            _owner = owner;
        }

        public string Text
        {
            get { return _owner.Text; }
            set { _owner.Text = value; }
        }

        public string ExtraText { get; set; } = string.Empty;

        public Color ImageTransparentColor { get; set; }
    }

    public class HeaderValues
    {
        private readonly Action _changed;
        /// <summary>
        /// Heading and Description start empty in this stub, unlike Krypton, whose header values
        /// default to the words "Heading" and "Description".
        /// </summary>
        private string _heading = string.Empty;
        private string _description = string.Empty;

        internal HeaderValues(Action changed, Image image)
        {
            _changed = changed;
            Image = image;
        }

        public string Heading
        {
            get { return _heading; }
            set { _heading = value ?? string.Empty; _changed(); }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value ?? string.Empty; _changed(); }
        }

        public Image Image { get; set; }

        public Color ImageTransparentColor { get; set; }

        internal string Caption
        {
            get { return _description.Length == 0 ? _heading : _heading + "  " + _description; }
        }
    }
}
