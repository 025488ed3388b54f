using System;
using System.Windows.Forms;
using System.Drawing;

namespace JALVETOR.Indolence
{
    [Serializable]
    public class FormSettings
    {
        //	The ClientSize and Locate
        int Left;
        int Top;
        int Width;
        int Height;
        bool Maximized;

        public FormSettings() { }

        public FormSettings(Form form)
            : this()
        {
            Collect(form);
        }

        public void Apply(Form form)
        {
            //	Move the window back to its start
            form.StartPosition = FormStartPosition.Manual;

            //	Apply the settings stored in this class
            if(Maximized)
            {
                //	We need to set the size before maximizing it
                form.Location = new Point(Left, Top);
                form.ClientSize = new Size(Width, Height);
                form.WindowState = FormWindowState.Maximized;
            }
            else
            {
                form.WindowState = FormWindowState.Normal;
                form.Location = new Point(Left, Top);
                form.ClientSize = new Size(Width, Height);
            }
        }

        public void Collect(Form form)
        {
            //	If this is a maximize window, we ignore the last
            //	non-maximized values
            if(form.WindowState == FormWindowState.Normal)
            {
                Left = form.Left;
                Top = form.Top;
                Width = form.ClientSize.Width;
                Height = form.ClientSize.Height;
            }

            Maximized = (form.WindowState == FormWindowState.Maximized);
        }
    }
}
