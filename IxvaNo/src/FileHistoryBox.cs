using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Collections;
using Microsoft.Win32;
using System.Text;

namespace IxvaNo
{
	public class FileHistoryBox : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.ComboBox cbPath;
		private OpenFileDialog pDlg = new OpenFileDialog();
		private ArrayList pHistory = new ArrayList();
		private int pMaxHistory = 10;
		private bool pAllowEmpty = false;
		private System.Windows.Forms.Button bChoose;
		private bool pPathOnly = true;
		private string pFilename;
		private System.ComponentModel.IContainer components;
		private string pRegPath = null;

		public event EventHandler FileChanged;
		private System.Windows.Forms.ToolTip toolTip1;
		private EventHandler SelectedIndexChangedHandler;
		private bool pSuppressChangeHandler = false;
        
		public FileHistoryBox()
		{
			InitializeComponent();
			// This has to be set after InitializeComponent to prevent Filename
			// getting modified
			SelectedIndexChangedHandler
				= new System.EventHandler(this.cbPath_SelectedIndexChanged);
			this.cbPath.SelectedIndexChanged += SelectedIndexChangedHandler;

			this.FontChanged
				+= new System.EventHandler(this.HandleFontChanged);
			this.Load += new EventHandler(this.HandleLoad);
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.cbPath = new System.Windows.Forms.ComboBox();
            this.bChoose = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // cbPath
            // 
            this.cbPath.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cbPath.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPath.Location = new System.Drawing.Point(0, 0);
            this.cbPath.Name = "cbPath";
            this.cbPath.Size = new System.Drawing.Size(237, 21);
            this.cbPath.TabIndex = 0;
            // 
            // bChoose
            // 
            this.bChoose.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.bChoose.Location = new System.Drawing.Point(240, 0);
            this.bChoose.Name = "bChoose";
            this.bChoose.Size = new System.Drawing.Size(64, 21);
            this.bChoose.TabIndex = 1;
            this.bChoose.Text = "Browse...";
            this.bChoose.Click += new System.EventHandler(this.bChoose_Click);
            // 
            // FileHistoryBox
            // 
            this.Controls.Add(this.cbPath);
            this.Controls.Add(this.bChoose);
            this.Name = "FileHistoryBox";
            this.Size = new System.Drawing.Size(304, 21);
            this.ResumeLayout(false);

		}
		#endregion

		// Since we're a combination of a combo and a button,
		// we try to make ourselves the typical 8 pixels taller than our font
		private void HandleFontChanged(object sender, System.EventArgs e)
		{
			// The height is kept at the font height plus 8 pixels; the button is one pixel
			// shorter.
			this.Height = this.Font.Height + 8;
			this.bChoose.Height = this.Font.Height + 7;
		}

		private void HandleLoad(object sender, System.EventArgs e)
		{
			// Load combo boxes with history and set
			// buttons to mirror the last use.
			this.cbPath.SelectedIndexChanged
				-= SelectedIndexChangedHandler;
			// RegistryKey depends on this.Name, which may only be final by Load, so the history is
			// read here and not in the constructor.
			RestoreHistory();
			SetupComboBox();
			// If there are one or more items, select the first.
			if (this.cbPath.Items.Count > 0)
			{
				this.cbPath.SelectedIndex = 0;
				this.toolTip1.SetToolTip(this.cbPath,
					this.pHistory[0].ToString());
			}
			this.cbPath.SelectedIndexChanged +=
				SelectedIndexChangedHandler;
		}
        
		// Optional number of history items to maintain (default 10)
		public int MaxHistory
		{
			get
			{
				return pMaxHistory;
			}
			set
			{
				// Zero or negative values are ignored and the previous limit stays.
				if (value > 0)
				{
					pMaxHistory = value;
					this.cbPath.MaxDropDownItems = value;
				}
			}
		}

		public bool AllowEmpty
		{
			get
			{
				return pAllowEmpty;
			}
			set
			{
				pAllowEmpty = value;
				if(pAllowEmpty)
					cbPath.DropDownStyle = ComboBoxStyle.DropDown;
				else
					cbPath.DropDownStyle = ComboBoxStyle.DropDownList;
			}
		}

		public bool PathOnly
		{
			get
			{
				return pPathOnly;
			}
			set
			{
				pPathOnly = value;
			}
		}

		// Return the path portion of the filename
		public string Pathname
		{
			get
			{
				// With PathOnly the filename already holds a directory, so it is returned as it
				// is.
				if(PathOnly)
					return Filename;
				else
					return System.IO.Path.GetDirectoryName(Filename);
			}
		}

		// Returns the selected filename (includes path also)
		public string Filename
		{
			get
			{
				return pFilename;
			}
			set
			{
				// A null value is stored as an empty string, so the getter never returns null once
				// it has been set.
				if(value == null)
					value = "";
				if(value != null) // Filename can't be null
				{
					pFilename = value;
					// Text is only what fits in the ComboBox
					cbPath.Text =
						FitToComboBox(value, cbPath);
					RememberFilename(pFilename);
					if(FileChanged != null)
						FileChanged(this, new EventArgs());
					// Set tooltip based on current text.
					toolTip1.SetToolTip(this.cbPath, pFilename);
				}
			}
		}

		// Registry base path to save history under (ie: MyProgram/0.0/)
		public string RegistryPath
		{
			set
			{
				pRegPath = value;
			}
			get
			{
				return pRegPath;
			}
		}

		// Determined from the registry path and control name.
		// Do not set directly.
		public string RegistryKey
		{
			get
			{
				if (null == RegistryPath)
					return null;
				return
				string.Format("SOFTWARE\\{0}\\{1}",
					RegistryPath, this.Name);
			}
		}

		// Save the current filename history. If RegistryPath
		// is set, then the information will be written in the
		// registry.
		public void SaveHistory()
		{
			if(RegistryKey == null)
				return;

			// The key lives under HKEY_LOCAL_MACHINE, so opening it for writing or creating it
			// throws for a user without rights to that hive; the history is then not saved.
			RegistryKey rk = null;
			try
			{
				rk = Registry.LocalMachine.OpenSubKey(
					RegistryKey, true);
				if (null == rk)
					rk = Registry.LocalMachine.CreateSubKey(RegistryKey);
			}
			catch (System.Security.SecurityException) { }
			catch (UnauthorizedAccessException) { }
			if (null == rk)
				return;
			rk.SetValue("NumPaths", pHistory.Count);
			for(int i = 0; i < pHistory.Count; i++)
			{
				rk.SetValue("Path" + i, pHistory[i]);
			}
			rk.Close();
		}

		private void RestoreHistory()
		{
			// Clear for new data (often the name changes after
			// initialization, so don't want to leave stale data)
			pHistory.Clear();
			if(RegistryKey == null)
				return;

			// Get information from registry
			RegistryKey rk
				= Registry.LocalMachine.OpenSubKey(
				RegistryKey, false);
			if (null == rk)
				return;
			// A missing NumPaths value is read as 0, so an empty key leaves the history empty.
			int count = (int)rk.GetValue("NumPaths", 0);
			if (0 >= count)
			{
				rk.Close();
				return;
			}
			// Get history items from registry
			for(int i = 0; i < count; i++)
			{
				string path
					= (string)rk.GetValue("Path" + i, null);
				// Missing PathN entries are skipped, so the history can hold fewer than NumPaths
				// items.
				if( path != null)
					pHistory.Add(path);
			}
			rk.Close();
			// The most recent entry becomes the current filename without raising FileChanged.
			if (pHistory.Count > 0)
				pFilename = (string)pHistory[0];
		}

		// Update the drop down from the history
		private void SetupComboBox()
		{
			cbPath.Items.Clear();
			for(int i = 0; i < pHistory.Count; i++)
				if(pHistory[i] != null)
					cbPath.Items.Add(FitToComboBox(
						pHistory[i].ToString(), cbPath));
			cbPath.MaxDropDownItems = this.MaxHistory;
		}

		private bool IsInHistory(string path)
		{
			for(int i = 0; i < pHistory.Count; i++)
				if((string)pHistory[i] == path)
					return true;
			return false;
		}

		private void RememberFilename(string filename)
		{
			// Empty names are never stored, so an allowed empty choice leaves the history
			// unchanged.
			if(filename == "")
				return;
			if(filename == null)
				return;
			// If it's new, add to the list and update the dropdown
			if(!IsInHistory(filename))
			{
				// Keeps the list at most pMaxHistory long by dropping the oldest (last) entry
				// before the new one goes to the front. An existing path is not moved here.
				if(pHistory.Count >= pMaxHistory)
					pHistory.RemoveAt(pHistory.Count-1);
				pHistory.Insert(0, filename);
			}
			SetupComboBox();
			cbPath.Text = FitToComboBox(filename, cbPath);
			// Save to storage only if proper to do so
			if (this.Created && this.Visible && this.Enabled)
				SaveHistory();
		}

		private void bChoose_Click(object sender, System.EventArgs e)
		{
			if(pPathOnly)
			{
				// Setup for choosing directory path
				pDlg.CheckFileExists = false;
				pDlg.CheckPathExists = true;
				// The placeholder file name inside the current folder opens the dialog in that
				// folder; only its directory part is kept afterwards.
				pDlg.FileName = (Filename != null
					? System.IO.Path.Combine(
					Filename,"Select a path")
					: "Select a path");
			}
			else
			{
				// Setup for choosing an existing file
				pDlg.CheckFileExists = true;
				pDlg.CheckPathExists = true;
				pDlg.FileName = Filename;
			}
			if(pDlg.ShowDialog() == System.Windows.Forms.DialogResult.Cancel)
				return;

			// Setting Filename rebuilds the combo items, which can raise SelectedIndexChanged; the
			// flag makes that handler return early so the history is not reordered a second time.
			pSuppressChangeHandler = true;
			if(PathOnly)
				Filename = System.IO.Path.GetDirectoryName(
					pDlg.FileName);
			else
				Filename = pDlg.FileName;
			pSuppressChangeHandler = false;
		}

		private void cbPath_SelectedIndexChanged(object sender,
			System.EventArgs e)
		{
			if(pSuppressChangeHandler)
				return;
			if(this.cbPath.SelectedIndex < 0)
				return;
			// Guards against an index with no history entry, for example while the items are being
			// rebuilt.
			if(this.cbPath.SelectedIndex >= pHistory.Count)
				return;

			object temp;
			temp = pHistory[cbPath.SelectedIndex];
			pFilename = (string)temp;

			// Move selection to first item, preserving
			// the order of the remaining items
			pHistory.RemoveAt(cbPath.SelectedIndex);
			pHistory.Insert(0, temp);

			// The combo items must mirror pHistory index for index, because the selected index is
			// used straight as a history index.
			cbPath.Items.RemoveAt(cbPath.SelectedIndex);
			cbPath.Items.Insert(0,
				FitToComboBox(temp.ToString(), this.cbPath));

			// Suppress self event since we're already in it
			this.cbPath.SelectedIndexChanged
				-= SelectedIndexChangedHandler;
			cbPath.SelectedIndex = 0;
			this.cbPath.SelectedIndexChanged +=
				SelectedIndexChangedHandler;

			// Signal event so clients know value was set.
			if(FileChanged != null)
				FileChanged(this, new EventArgs());
			// Set tooltip based on current text.
			toolTip1.SetToolTip(this.cbPath, pFilename);
		}

		// Return the text, cut at the left if needed,
		// so it fits in the combo box.
		private string FitToComboBox(string text, ComboBox cBox)
		{
			Graphics g = cBox.CreateGraphics();
			int charsFitted;
			int linesFilled;

			// Reverse the text so that last characters
			// will fit if they don't normally
			StringBuilder sb = new StringBuilder();
			foreach(char ch in text)
				sb.Insert(0, ch);
			
			StringFormat sf = new StringFormat(
				StringFormatFlags.NoWrap);
			// The box passed is 20 pixels narrower than the client area so the text leaves room
			// beside the drop-down arrow.
			g.MeasureString(sb.ToString(), cBox.Font,
				new SizeF(cBox.ClientSize.Width - 20,
					cBox.ClientSize.Height),
				sf, out charsFitted, out linesFilled);
				// -20 is fudge factor for box type

			g.Dispose();
			sf.Dispose();

			// Based on the chars fitted, return substring
			// (might be whole thing)
			if(charsFitted < text.Length)
				return "..." + text.Substring(
					text.Length - charsFitted);
			return text;
		}
	}
}
