/*
 * Serializable snapshot of a control's bounds, visibility and enabled state. Collect copies these
 * from a control, Apply writes them back, and the constructor taking a control collects at once.
 * The bounds are the outer Location and Size.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace JALVETOR.Indolence
{
    [Serializable]
    public class ControlSettings
    {
        //	The ClientSize and Locate
        int Left;
        int Top;
        int Width;
        int Height;
        bool Visible;
        bool Enabled;

        /// <summary>
        /// All fields start at zero or false. Applying an uncollected instance moves the control to
        /// 0,0 with zero size, then hides and disables it.
        /// </summary>
        public ControlSettings() { }

        public ControlSettings(Control control)
            : this()
        {
            Collect(control);
        }

        public void Apply(Control control)
        {
            // The location is set first, then the outer Size.
            control.Location = new Point(Left, Top);
            control.Size = new Size(Width, Height);
            control.Visible = Visible;
            control.Enabled = Enabled;
        }

        public void Collect(Control control)
        {
            Left = control.Left;
            Top = control.Top;
            Width = control.Width;
            Height = control.Height;
            Visible = control.Visible;
            Enabled = control.Enabled;
        }
    }
}
