// Stand-in for the commands, button specs and context menus of the Krypton toolkit (ComponentFactory.Krypton.Toolkit).
// A ButtonSpec is a tool strip button: a click raises Click, runs its KryptonCommand and drops down its
// KryptonContextMenu. A context menu shows as a ContextMenuStrip built from its items; a menu item runs its command.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class KryptonCommand : Component
    {
        public string Text { get; set; } = string.Empty;

        public bool Enabled { get; set; } = true;

        public event EventHandler Execute;

        /// <summary>Raises Execute unless the command is disabled.</summary>
        public void PerformExecute()
        {
            if (Enabled && Execute != null)
                Execute(this, EventArgs.Empty);
        }
    }

    public class ButtonSpecAny : Component
    {
        // a tooltip only from ToolTipTitle: one from the text would cover the first item of the button's menu
        private readonly ToolStripButton _item = new ToolStripButton { Alignment = ToolStripItemAlignment.Right, AutoToolTip = false };
        private string _text = string.Empty;
        private KryptonCommand _command;

        public ButtonSpecAny()
        {
            _item.Click += (sender, e) => PerformClick();
        }

        internal ToolStripItem Item
        {
            get { return _item; }
        }

        public string UniqueName { get; set; }

        public string Text
        {
            get { return _text; }
            set { _text = value ?? string.Empty; ShowText(); }
        }

        public Image Image
        {
            get { return _item.Image; }
            set { _item.Image = value; }
        }

        public string ToolTipTitle
        {
            get { return _item.ToolTipText; }
            set { _item.ToolTipText = value; }
        }

        public bool Visible
        {
            get { return _item.Available; }
            set { _item.Available = value; }
        }

        public KryptonCommand KryptonCommand
        {
            get { return _command; }
            set { _command = value; ShowText(); }
        }

        public KryptonContextMenu KryptonContextMenu { get; set; }

        public event EventHandler Click;

        private void ShowText()
        {
            _item.Text = _text.Length == 0 && _command != null ? _command.Text : _text;
        }

        public void PerformClick()
        {
            Click?.Invoke(this, EventArgs.Empty);
            _command?.PerformExecute();
            if (KryptonContextMenu != null && _item.Owner != null)
                KryptonContextMenu.Show(_item.Owner, new Point(_item.Bounds.Left, _item.Bounds.Bottom));
        }
    }

    /// <summary>The button specs of a header or form, kept as buttons of the given tool strip.</summary>
    public class ButtonSpecCollection : Collection<ButtonSpecAny>
    {
        private readonly ToolStrip _strip;

        internal ButtonSpecCollection(ToolStrip strip)
        {
            _strip = strip;
        }

        public void AddRange(ButtonSpecAny[] buttonSpecs)
        {
            foreach (ButtonSpecAny buttonSpec in buttonSpecs)
                Add(buttonSpec);
        }

        protected override void InsertItem(int index, ButtonSpecAny item)
        {
            base.InsertItem(index, item);
            _strip.Items.Add(item.Item);
        }

        protected override void RemoveItem(int index)
        {
            _strip.Items.Remove(this[index].Item);
            base.RemoveItem(index);
        }
    }

    public class KryptonContextMenu : Component
    {
        private ContextMenuStrip _strip;

        public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();

        /// <summary>Shows the menu at a point of the given control.</summary>
        public void Show(Control control, Point location)
        {
            Close();
            _strip = new ContextMenuStrip();
            foreach (KryptonContextMenuItemBase item in Items)
                item.AddTo(_strip.Items, Items);
            // The location is taken in the control's client coordinates and passed to
            // ContextMenuStrip.Show, whereas the toolkit's KryptonContextMenu.Show takes a screen
            // point.
            _strip.Show(control, location);
        }

        public void Close()
        {
            if (_strip == null)
                return;
            _strip.Close();
            _strip = null;
        }
    }

    public class KryptonContextMenuCollection : Collection<KryptonContextMenuItemBase>
    {
        public void AddRange(KryptonContextMenuItemBase[] items)
        {
            foreach (KryptonContextMenuItemBase item in items)
                Add(item);
        }
    }

    public abstract class KryptonContextMenuItemBase : Component
    {
        /// <summary>Adds the menu entries of this item; siblings are the items of the same collection.</summary>
        internal abstract void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings);
    }

    /// <summary>A group of items shown one after the other.</summary>
    public class KryptonContextMenuItems : KryptonContextMenuItemBase
    {
        public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();

        internal override void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings)
        {
            foreach (KryptonContextMenuItemBase item in Items)
                item.AddTo(target, Items);
        }
    }

    /// <summary>
    /// Unlike the toolkit's KryptonContextMenuItem, which has its own Click event and an Items
    /// collection for a submenu, this stub entry has neither: a click only runs KryptonCommand, and
    /// the entry takes its text from the command whenever the command's text is not empty.
    /// </summary>
    public class KryptonContextMenuItem : KryptonContextMenuItemBase
    {
        public string Text { get; set; } = string.Empty;

        public KryptonCommand KryptonCommand { get; set; }

        internal override void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings)
        {
            string text = KryptonCommand != null && !string.IsNullOrEmpty(KryptonCommand.Text) ? KryptonCommand.Text : Text;
            ToolStripMenuItem menuItem = new ToolStripMenuItem(text);
            menuItem.Enabled = KryptonCommand == null || KryptonCommand.Enabled;
            menuItem.Click += (sender, e) => KryptonCommand?.PerformExecute();
            target.Add(menuItem);
        }
    }

    public class KryptonContextMenuSeparator : KryptonContextMenuItemBase
    {
        internal override void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings)
        {
            target.Add(new ToolStripSeparator());
        }
    }

    /// <summary>A menu entry with a check mark that turns on and off when clicked.</summary>
    public class KryptonContextMenuCheckBox : KryptonContextMenuItemBase
    {
        public KryptonContextMenuCheckBox(string initialText)
        {
            Text = initialText;
        }

        public string Text { get; set; }

        public object Tag { get; set; }

        public bool Checked { get; set; }

        public event EventHandler Click;

        internal override void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings)
        {
            ToolStripMenuItem menuItem = new ToolStripMenuItem(Text) { Checked = Checked };
            menuItem.Click += (sender, e) =>
            {
                Checked = !Checked;
                Click?.Invoke(this, EventArgs.Empty);
            };
            target.Add(menuItem);
        }
    }

    /// <summary>A menu entry that is checked when clicked, unchecking the radio buttons beside it.</summary>
    public class KryptonContextMenuRadioButton : KryptonContextMenuItemBase
    {
        public KryptonContextMenuRadioButton(string initialText)
        {
            Text = initialText;
        }

        public string Text { get; set; }

        public object Tag { get; set; }

        public bool Checked { get; set; }

        public event EventHandler Click;

        internal override void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings)
        {
            ToolStripMenuItem menuItem = new ToolStripMenuItem(Text) { Checked = Checked };
            menuItem.Click += (sender, e) =>
            {
                foreach (KryptonContextMenuItemBase sibling in siblings)
                {
                    KryptonContextMenuRadioButton radioButton = sibling as KryptonContextMenuRadioButton;
                    if (radioButton != null)
                        radioButton.Checked = radioButton == this;
                }
                Click?.Invoke(this, EventArgs.Empty);
            };
            target.Add(menuItem);
        }
    }

    /// <summary>
    /// This stub keeps no Checked state and shows a plain menu entry whose click only raises Click,
    /// while the toolkit's check button has a Checked state.
    /// </summary>
    public class KryptonContextMenuCheckButton : KryptonContextMenuItemBase
    {
        public KryptonContextMenuCheckButton()
            : this(string.Empty)
        {
        }

        public KryptonContextMenuCheckButton(string initialText)
        {
            Text = initialText;
        }

        public string Text { get; set; }

        public event EventHandler Click;

        internal override void AddTo(ToolStripItemCollection target, IList<KryptonContextMenuItemBase> siblings)
        {
            ToolStripMenuItem menuItem = new ToolStripMenuItem(Text);
            menuItem.Click += (sender, e) => Click?.Invoke(this, EventArgs.Empty);
            target.Add(menuItem);
        }
    }
}
