/*
 * Wraps a ProgressDialogInternal window for long work run on the UI thread. Show records the
 * parent, gives it a wait cursor and can disable it, and Close restores both, so Close needs a
 * prior Show. Show, Increment and Close each call Application.DoEvents so the windows repaint and
 * a Cancel click is handled. Callers poll Cancelled between steps.
 */
using System.Windows.Forms;
using System.Drawing;

namespace JALVETOR.Indolence
{
	public class ProgressDialog
	{
        #region Constructor and Public properties

        public ProgressDialog(string caption, int count, bool canCancel)
        {
            pDialog = new ProgressDialogInternal(caption, count, canCancel);
        }

		public void Show( Control parent, bool disable )
		{
            pParent = parent;
            pDisable = disable;
            pParent.Cursor = Cursors.WaitCursor;
                        if (disable)
                        { 
                                pParent.Enabled = false;
                        }
             pDialog.Show();
             pDialog.Cursor = Cursors.WaitCursor;
             Application.DoEvents();
		}

		public void Close()  
		{
            pDialog.Cursor = Cursors.Default;
            pDialog.Close();
            if (pDisable)
			{
                pParent.Enabled = true;
            }
            pParent.Cursor = Cursors.Default;
            pParent.BringToFront();
            Application.DoEvents();
            
		}

		/// <summary>
		/// Call once per step of the count given to the constructor; DoEvents between steps lets
		/// Cancelled change.
		/// </summary>
		public void Increment() 
		{
            pDialog.Increment();
            Application.DoEvents();
		}

        public bool Cancelled
        {
        get { return pDialog.DialogResult == DialogResult.Cancel; }
        }
        
        public string Text 
        {
            get { return pDialog.Text; }
            set { pDialog.Text = value; }
        }

        public Icon Icon
        {
            get { return pDialog.Icon; }
            set { pDialog.Icon = value; }
        }
        #endregion

        #region Private member variables

        private ProgressDialogInternal pDialog;

        private Control pParent;
        private bool pDisable;

        #endregion
	}
}
