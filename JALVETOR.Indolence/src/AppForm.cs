/*
 * Base form that restores its window placement and gives derived forms hooks for saving their
 * other state. The constructor takes the shared storage object from AppHelper and attaches Load,
 * Closing and Resize handlers. Load applies the FormSettings stored under "FormSettings\" plus the
 * form's Name, or makes a fresh one, and then runs ReadControlStates. Each Resize refreshes that
 * object, and Closing calls WriteControlStates and stores it back. Storage.Set only updates the
 * shared object; AppHelper.Finish is what calls its Write.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace JALVETOR.Indolence
{
    public class AppForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Null until Load. The handlers are attached in the base constructor, so Resize can fire
        /// earlier while the derived InitializeComponent sets sizes; that is why Resize and Closing
        /// test for null.
        /// </summary>
        protected FormSettings pFormSettings = null;
        protected AppStorage pStorage = null;
        private bool pFormBusy = false;

        public AppForm()
        {
            // Copies the static reference once, so later reassigning AppHelper.Storage does not
            // affect forms already built.
            pStorage = AppHelper.Storage;

            //	Hookup up events
            this.Load += new System.EventHandler(this.HandleFormLoad);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.HandleFormClosing);
            this.Resize += new System.EventHandler(this.HandleFormResize);
        }

        //	By Load the derived form's InitializeComponent has set Name, which the settings are kept under
        private void HandleFormLoad(object sender, System.EventArgs e)
        {
            //	Set the form state to the previous value
            FormSettings pos = (FormSettings)Storage.Get("FormSettings\\" + this.Name, null);
            if (pos != null)
            {
                pFormSettings = pos;
                pFormSettings.Apply(this);
            }
            else
            {
                pFormSettings = new FormSettings();
            }

            //	Read all the other control state
            ReadControlStates();
        }

        private void HandleFormClosing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            WriteControlStates();
            if(pFormSettings != null)
            {
                pFormSettings.Collect(this);
                Storage.Set("FormSettings\\" + this.Name, pFormSettings);
            }
        }

        /// <summary>
        /// FormSettings.Collect only takes bounds while the window is Normal. Resizing to 800x600
        /// and then maximizing therefore keeps 800x600 as the size to restore.
        /// </summary>
        private void HandleFormResize(object sender, System.EventArgs e)
        {
            if(pFormSettings != null)
            {
                pFormSettings.Collect(this);
            }
        }

        protected AppStorage Storage { get { return pStorage; } }
        /// <summary>
        /// Setting true shows the wait cursor and disables the whole form. Setting false re-enables
        /// it and restores the default cursor.
        /// </summary>
        protected bool FormIsBusy
        {
            get { return pFormBusy; }
            set
            {
                pFormBusy = value;

                if(pFormBusy)
                {
                    this.Cursor = Cursors.WaitCursor;
                    this.Enabled = false;
                }
                else
                {
                    this.Enabled = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Empty by default. ReadControlStates runs at the end of Load, after placement is applied;
        /// WriteControlStates runs first in Closing, before placement is stored.
        /// </summary>
        virtual protected void ReadControlStates() { }
        virtual protected void WriteControlStates() { }
    }
}
