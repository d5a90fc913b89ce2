// Stand-in for KryptonGallery of the Krypton ribbon (ComponentFactory.Krypton.Ribbon), which no registry serves:
// shows the images of its ImageList one at a time, with buttons on the right to scroll to the previous or next one;
// a click on the image selects it.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Ribbon
{
    public class KryptonGallery : Control
    {
        private const int ScrollWidth = 16;
        private ImageList _imageList;
        private int _selectedIndex = -1;
        private int _shownIndex;

        public KryptonGallery()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
        }

        public ImageList ImageList
        {
            get { return _imageList; }
            set { _imageList = value; _shownIndex = 0; Invalidate(); }
        }

        /// <summary>The selected image, -1 for none; setting it shows that image and raises SelectedIndexChanged on a change.</summary>
        public int SelectedIndex
        {
            get { return _selectedIndex; }
            set
            {
                if (value >= 0)
                    _shownIndex = value;
                Invalidate();
                if (value == _selectedIndex)
                    return;
                _selectedIndex = value;
                SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>Items per line and lines shown.</summary>
        public Size PreferredItemSize { get; set; }

        /// <summary>
        /// PreferredItemSize and SmoothScrolling are kept but unused, since this stub shows one
        /// image at a time. Krypton lays the gallery out with PreferredItemSize items per line and
        /// PreferredItemSize lines, and animates scrolling when SmoothScrolling is set.
        /// </summary>
        public bool SmoothScrolling { get; set; }

        public event EventHandler SelectedIndexChanged;

        private int Count
        {
            get { return _imageList == null ? 0 : _imageList.Images.Count; }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (Count == 0)
                return;
            if (e.X >= Width - ScrollWidth)
            {
                _shownIndex = e.Y < Height / 2 ? Math.Max(0, _shownIndex - 1) : Math.Min(Count - 1, _shownIndex + 1);
                Invalidate();
            }
            else
                SelectedIndex = _shownIndex;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle imageArea = new Rectangle(0, 0, Width - ScrollWidth, Height);
            if (_shownIndex < Count)
            {
                Image image = _imageList.Images[_shownIndex];
                float scale = Math.Min((float)(imageArea.Width - 4) / image.Width, (float)(imageArea.Height - 4) / image.Height);
                int w = (int)(image.Width * scale), h = (int)(image.Height * scale);
                e.Graphics.DrawImage(image, (imageArea.Width - w) / 2, (imageArea.Height - h) / 2, w, h);
                if (_shownIndex == _selectedIndex)
                    e.Graphics.DrawRectangle(SystemPens.Highlight, 1, 1, imageArea.Width - 3, imageArea.Height - 3);
            }
            DrawScrollButton(e.Graphics, new Rectangle(Width - ScrollWidth, 0, ScrollWidth, Height / 2), true, _shownIndex > 0);
            DrawScrollButton(e.Graphics, new Rectangle(Width - ScrollWidth, Height / 2, ScrollWidth, Height - Height / 2), false, _shownIndex < Count - 1);
        }

        private static void DrawScrollButton(Graphics graphics, Rectangle bounds, bool up, bool enabled)
        {
            ControlPaint.DrawButton(graphics, bounds, enabled ? ButtonState.Normal : ButtonState.Inactive);
            int x = bounds.Left + bounds.Width / 2, y = bounds.Top + bounds.Height / 2, d = up ? -2 : 2;
            graphics.FillPolygon(enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText,
                new[] { new Point(x - 4, y - d), new Point(x + 4, y - d), new Point(x, y + d) });
        }
    }
}
