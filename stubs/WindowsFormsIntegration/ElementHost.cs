// Stand-in for System.Windows.Forms.Integration.ElementHost (WindowsFormsIntegration.dll, WPF hosting), which Mono
// lacks: the controls it hosts are Windows Forms controls here, so it shows its Child filling its area.
namespace System.Windows.Forms.Integration
{
    public class ElementHost : Control
    {
        private Control _child;

        public ElementHost()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
        }

        public Control Child
        {
            get { return _child; }
            set
            {
                if (_child != null)
                    Controls.Remove(_child);
                _child = value;
                if (_child != null)
                {
                    _child.Dock = DockStyle.Fill;
                    Controls.Add(_child);
                }
            }
        }

        public bool BackColorTransparent { get; set; }
    }
}
