/*
 * Gives assembly facts for the entry assembly and keeps per-application values in the registry
 * under HKLM\SOFTWARE\<company>\<appName>. Value names are backslash paths. ParseKey turns every
 * segment but the last into nested subkeys, creating any that are missing, and the last segment
 * names the value. The typed getters and setters build on that. Recursive control-state saving,
 * form and control placement, and tree-view expansion all build on those getters and setters.
 * XmlWrite and XmlRead are standalone file helpers, and Current is a static slot that callers fill
 * themselves.
 */
using System;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;

namespace JALVETOR.Indolence
{
    /// <summary>
    /// Provides assembly attribute data for the calling assembly.
    /// </summary>
    public class AppSettings
    {
        /// <summary>
        /// Only the Current property reads or writes this field; nothing in the class assigns it on
        /// its own.
        /// </summary>
        private static AppSettings pCurrent = null;

        /// <summary>
        /// Fixed company segment of the registry path; every application using this class shares
        /// it.
        /// </summary>
        private string pCompany = "FENLATIX";
        private string pAppName = null;
        /// <summary>
        /// Opened in the constructor and released by Close or the finalizer. ParseKey, Delete and
        /// the value accessors do not use it; they work from Registry.LocalMachine and pKeyPath.
        /// </summary>
        private RegistryKey pKey = null;
        private string pKeyPath = null;
        private Assembly pAssembly = null;

        public AppSettings(string appName)
        {
            // GetEntryAssembly is the executable that started the process, not necessarily the
            // assembly holding this class. Name, Version and the attributes below describe that
            // executable.
            pAssembly = Assembly.GetEntryAssembly();

            pAppName = appName;
            // For example, appName "Viewer" gives SOFTWARE\<company>\Viewer, and every later key
            // path is appended to this.
            pKeyPath = string.Format(@"SOFTWARE\{0}\{1}", pCompany, pAppName);

            // Opened writable. If the key is absent, CreateSubKey makes it, so the application
            // root exists once construction succeeds.
            pKey = Registry.LocalMachine.OpenSubKey(pKeyPath, true);
            if (pKey == null)
            {
                pKey = Registry.LocalMachine.CreateSubKey(pKeyPath);
            }
        }

        ~AppSettings()
        {
            Close();
        }

        /// <summary>
        /// Nulling the field makes a second call, including the one from the finalizer, do nothing.
        /// </summary>
        public void Close()
        {
            if (pKey != null)
            {
                pKey.Close();
                pKey = null;
            }
        }

        //	--------------------------------------------
        //	Assembly Information
        //	--------------------------------------------
        public string Name
        {
            get { return pAssembly.GetName().Name; }
        }

        public string Version
        {
            get { return pAssembly.GetName().Version.Major + "." + pAssembly.GetName().Version.Minor; }
        }

        public string Build
        {
            get { return string.Format("{0}", pAssembly.GetName().Version.Build); }
        }

        public string VersionLong
        {
            get { return string.Format("{0}.{1} Build {2}", pAssembly.GetName().Version.Major, pAssembly.GetName().Version.Minor, pAssembly.GetName().Version.Build); }
        }

        public string Copyright
        {
            get
            {
                AssemblyCopyrightAttribute copyright =
                    (AssemblyCopyrightAttribute)pAssembly.GetCustomAttributes(
                        typeof(AssemblyCopyrightAttribute), false)[0];
                return copyright.Copyright;
            }
        }

        public string Description
        {
            get
            {
                AssemblyDescriptionAttribute description =
                 (AssemblyDescriptionAttribute)pAssembly.GetCustomAttributes(
                    typeof(AssemblyDescriptionAttribute), false)[0];
                return description.Description;
            }
        }

        //-----------------------------------------------
        //	Xml Settings
        //-----------------------------------------------
        static public void XmlWrite(object obj, string filename)
        {
            // XmlSerializer wraps real failures in InvalidOperationException. The handler rethrows
            // the inner exception, or the one inside that when present, so the caller sees the
            // underlying cause.
            try
            {
                XmlSerializer xmlWriter = new XmlSerializer(obj.GetType());

                // The using block closes the writer even if Serialize throws, which leaves the
                // file released, though possibly partly written.
                using (TextWriter tw = new StreamWriter(filename))
                    xmlWriter.Serialize(tw, obj);
            }
            catch (System.InvalidOperationException e)
            {
                if (e.InnerException != null)
                {
                    if (e.InnerException.InnerException != null)
                        throw e.InnerException.InnerException;
                    else
                        throw e.InnerException;
                }
                else
                    throw e;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Behaves like AppObject.ReadFromXML: it returns null for a missing file, disables
        /// external resolution, and lets deserialization errors propagate.
        /// </summary>
        static public object XmlRead(string filename, Type objType)
        {
            object obj = null;
            if (File.Exists(filename) == false)
                return null;

            XmlSerializer xmlReader = new XmlSerializer(objType);

            FileStream fs = null;

            try
            {
                fs = new FileStream(filename, FileMode.Open);
                System.Xml.XmlTextReader xmlRead = new System.Xml.XmlTextReader(fs);
                xmlRead.XmlResolver = null;
                obj = xmlReader.Deserialize(xmlRead);
            }
            catch (FileNotFoundException)
            {
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }

            return obj;
        }

        //	--------------------------------------------
        //	Registry access
        //	--------------------------------------------
        RegistryKey ParseKey(string keyName)
        {
            // Example: "Form\Main\Left" splits into Form, Main and Left. The loop visits only Form
            // and Main, creating ...\Form and ...\Form\Main if absent, and the method returns
            // ...\Form\Main opened writable. Callers then use Path.GetFileName to get "Left" as
            // the value name. A name with no backslash skips the loop and returns the application
            // root key.
            string[] subKeys = keyName.Split('\\');
            System.Text.StringBuilder sb = new System.Text.StringBuilder(pKeyPath);
            for (int i = 0; i < subKeys.Length - 1; i++)
            {
                sb.AppendFormat(@"\{0}", subKeys[i]);

                //	Test the string
                RegistryKey tmp = Registry.LocalMachine.OpenSubKey(sb.ToString(), true);
                if (tmp == null)
                {
                    //	Create it
                    tmp = Registry.LocalMachine.CreateSubKey(sb.ToString());
                }
                //	Close it
                tmp.Close();
            }

            return Registry.LocalMachine.OpenSubKey(sb.ToString(), true);
        }

        public void Delete(string keyName)
        {
            // Here keyName is a key path, not a value path, and its whole subtree is removed.
            // Passing false means a missing key is not an error.
            Registry.LocalMachine.DeleteSubKeyTree(pKeyPath + "\\" + keyName, false);
        }

        public object GetValue(string keyName, object defValue)
        {
            RegistryKey key = ParseKey(keyName);
            // defValue is returned when the value does not exist. The key is closed before
            // returning, so nothing stays open between calls.
            object ret = key.GetValue(Path.GetFileName(keyName), defValue);
            key.Close();
            return ret;
        }

        public string GetString(string keyName, string defValue)
        {
            // This is a direct cast, so a value stored as another registry kind throws
            // InvalidCastException. For example, an int stored by SetValue read back through
            // GetString throws. GetInt below has the same rule.
            return (string)GetValue(keyName, defValue);
        }

        public int GetInt(string keyName, int defValue)
        {
            return (int)GetValue(keyName, defValue);
        }

        public bool GetBool(string keyName, bool defValue)
        {
            //	Zero == false
            if (GetInt(keyName, defValue == false ? 0 : 1) == 0)
                return false;
            return true;
        }

        public void SetValue(string keyName, object val)
        {
            RegistryKey key = ParseKey(keyName);
            // ParseKey creates missing intermediate keys, so a null here would mean the final open
            // failed.
            if (key == null)
                throw new NullReferenceException("Could not parse key name.");

            // RegistryKey.SetValue chooses the kind from the runtime type: int becomes a DWORD and
            // string a string. Other types, such as DateTime, are stored as their ToString text.
            key.SetValue(Path.GetFileName(keyName), val);
            key.Close();
        }

        public void SetValue(string keyName, bool val)
        {
            // Bools are stored as the int 0 or 1 so that GetBool can read them through GetInt.
            // Passing a bool expression picks this overload over the object one.
            SetValue(keyName, val == false ? 0 : 1);
        }

        //---------------------------------------------------------
        //	Controls
        //---------------------------------------------------------
        //	Save Controls
        public void SaveControlStates(Control control, string basepath)
        {
            // Each level adds the control's Name as a key. A form "Main" with basepath "" writes
            // Main\Enabled, and its child okButton writes Main\okButton\Enabled. Sibling controls
            // with the same Name share entries.
            string current = basepath + control.Name + "\\";

            SetValue(current + "Enabled", control.Enabled);
            SetValue(current + "Visible", control.Visible);
            if (control is RadioButton)
                SetValue(current + "Value", (control as RadioButton).Checked);
            else if (control is CheckBox)
                SetValue(current + "Value", (control as CheckBox).Checked);
            else if (control is ComboBox)
                SetValue(current + "Value", (control as ComboBox).SelectedIndex);
            else if (control is ListBox)
                SetValue(current + "Value", (control as ListBox).SelectedIndex);
            else if (control is DateTimePicker)
                SetValue(current + "Value", (control as DateTimePicker).Value);

            // Recursion covers nested containers. Each child's path is built on its parent's path,
            // so the saved layout mirrors the control tree.
            foreach (Control c in control.Controls)
            {
                SaveControlStates(c, current);
            }
        }

        //	Restore Controls
        public void RestoreControlStates(Control control, string basepath)
        {
            string current = basepath + control.Name + "\\";
            // The top-level control, when it is a Form, keeps its current Enabled state. Every
            // other control takes the stored value, or keeps its own when none is stored.
            if (control is Form == false)
                control.Enabled = GetBool(current + "Enabled", control.Enabled);

            if (control is RadioButton)
                (control as RadioButton).Checked = GetBool(current + "Value", (control as RadioButton).Checked);
            else if (control is CheckBox)
                (control as CheckBox).Checked = GetBool(current + "Value", (control as CheckBox).Checked);
            else if (control is ComboBox)
            {
                int index = GetInt(current + "Value", (control as ComboBox).SelectedIndex);
                // Only the upper bound is checked. A stored 5 with three items leaves the
                // selection unchanged, while a stored -1 clears it.
                if (index < (control as ComboBox).Items.Count)
                    (control as ComboBox).SelectedIndex = index;
            }
            else if (control is ListBox)
            {
                int index = GetInt(current + "Value", (control as ListBox).SelectedIndex);
                if (index < (control as ListBox).Items.Count)
                    (control as ListBox).SelectedIndex = index;
            }
            else if (control is DateTimePicker)
                (control as DateTimePicker).Value = DateTime.Parse(GetString(current + "Value", (control as DateTimePicker).Value.ToString()));

            foreach (Control c in control.Controls)
            {
                RestoreControlStates(c, current);
            }
        }

        //---------------------------------------------------------
        //	Form Settings
        //---------------------------------------------------------
        //	Form Settings
        public void SaveFormPos(Form form)
        {
            // The saved layout is Form\<name>\Left, Top, Width, Height and Maximized. Width and
            // Height are the client area, not the outer window.
            string current = "Form\\" + form.Name + "\\";

            SetValue(current + "Left", form.Location.X);
            SetValue(current + "Top", form.Location.Y);
            SetValue(current + "Width", form.ClientSize.Width);
            SetValue(current + "Height", form.ClientSize.Height);
            // Left, Top and the client size are written even when the form is maximized, so they
            // then hold the maximized bounds.
            if (form.WindowState == FormWindowState.Maximized)
                SetValue(current + "Maximized", 1);
            else
                SetValue(current + "Maximized", 0);
        }

        public void RestoreFormPos(Form form)
        {
            string current = "Form\\" + form.Name + "\\";

            // When maximized, the stored position and size are not read at all. The window's own
            // defaults stay as the bounds it returns to.
            if (GetInt(current + "Maximized", 0) == 1)
            {
                form.WindowState = FormWindowState.Maximized;
                return;
            }

            int x = GetInt(current + "Left", form.Left);
            int y = GetInt(current + "Top", form.Top);
            //	As FormSettings.Apply: a start position would move the window away again once shown
            form.StartPosition = FormStartPosition.Manual;
            form.Location = new Point(x, y);

            x = GetInt(current + "Width", form.ClientSize.Width);
            y = GetInt(current + "Height", form.ClientSize.Height);
            // This is the client size, matching what SaveFormPos wrote. The window is forced to
            // Normal afterwards.
            form.ClientSize = new Size(x, y);
            form.WindowState = FormWindowState.Normal;
        }

        //---------------------------------------------------------
        //	Control Settings
        //---------------------------------------------------------
        public void SaveControlPos(Control control)
        {
            // Keyed by the control's Name alone under "Control", with no form name. Controls with
            // equal names on different forms therefore share these values.
            string current = "Control\\" + control.Name + "\\";

            SetValue(current + "Left", control.Left);
            SetValue(current + "Top", control.Top);
            SetValue(current + "Width", control.Width);
            SetValue(current + "Height", control.Height);
            SetValue(current + "Visible", control.Visible ? 1 : 0);
        }

        public void RestoreControlPos(Control control)
        {
            string current = "Control\\" + control.Name + "\\";

            control.Left = GetInt(current + "Left", control.Left);
            control.Top = GetInt(current + "Top", control.Top);
            control.Width = GetInt(current + "Width", control.Width);
            control.Height = GetInt(current + "Height", control.Height);
            // Visible is stored as 1 or 0, and any non-zero value restores as visible.
            control.Visible = GetInt(current + "Visible", control.Visible ? 1 : 0) != 0;
        }

        //-------------------------------------------------------------
        //	TreeView Items
        //-------------------------------------------------------------
        void SaveTreeViewBranch(string basename, TreeNodeCollection nodes)
        {
            foreach (TreeNode node in nodes)
            {
                // FullPath joins node texts with the tree's PathSeparator, which is a backslash by
                // default, so each node becomes a nested registry key. For example, basename
                // "treeNodes\Last\" and node "Root\Child" write Expanded under
                // ...\treeNodes\Last\Root\Child.
                string current = basename + node.FullPath;
                SetValue(current + @"\Expanded", node.IsExpanded ? 1 : 0);
                SetValue(current + @"\Visible", node.IsVisible ? 1 : 0);

                if (node.Nodes.Count > 0)
                    SaveTreeViewBranch(basename, node.Nodes);
            }
        }

        public void SaveTreeView(TreeView tv, string name)
        {
            // The old branch is deleted first, so nodes removed from the tree since the last save
            // leave no entries behind.
            Delete(tv.Name + @"Nodes\" + name);
            string baseName = tv.Name + @"Nodes\" + name + @"\";
            SaveTreeViewBranch(baseName, tv.Nodes);
            if (tv.SelectedNode != null)
                SetValue(baseName + "SelectedNode", tv.SelectedNode.FullPath);
        }

        void RestoreTreeViewBranch(string basename, TreeNodeCollection nodes)
        {
            foreach (TreeNode node in nodes)
            {
                string current = basename + node.FullPath;
                // This only ever expands. A node with no stored entry defaults to its current
                // state, so it is left as it is. The parent is expanded before its children are
                // visited.
                if (GetInt(current + @"\Expanded", node.IsExpanded == true ? 1 : 0) != 0)
                    node.Expand();

                if (node.Nodes.Count > 0)
                    RestoreTreeViewBranch(basename, node.Nodes);
            }
        }

        public void RestoreTreeView(TreeView tv, string name)
        {
            // Redraws are held off while many nodes expand. The selection is set after EndUpdate
            // so that EnsureVisible scrolls the drawn tree.
            tv.BeginUpdate();
            string baseName = tv.Name + @"Nodes\" + name + @"\";
            RestoreTreeViewBranch(baseName, tv.Nodes);
            string selected = GetString(baseName + "SelectedNode", null);
            
            tv.EndUpdate();	//	Re-draw

            if (selected != null)
            {
                tv.SelectedNode = TreeViewTools.SelectTreeNode(tv.Nodes, selected);
            }
            else if (tv.Nodes.Count > 0)
            {
                // With no stored selection, the first root node is selected; an empty tree is left
                // without one.
                tv.SelectedNode = tv.Nodes[0];
            }
            if (tv.SelectedNode != null)
                tv.SelectedNode.EnsureVisible();
        }

        public Stream GetResourceStream(string name)
        {
            // GetManifestResourceStream returns null when no resource has this exact name. The
            // name is searched in the entry assembly, not this one.
            return pAssembly.GetManifestResourceStream(name);
        }

        public static AppSettings Current { get { return pCurrent; } set { pCurrent = value; } }
    }
}
