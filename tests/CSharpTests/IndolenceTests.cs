/*
 * Exercises the settings, storage, form, control-linking, event, HTML, log, progress and
 * history-box helpers by driving real Windows Forms controls, the registry and temp files. Most
 * checks save through one object and restore into a second, newly built one, so a pass shows the
 * state went through storage rather than staying in memory. Guid-based names keep each run's
 * registry keys and files apart. AppHelper.Storage and AppSettings.Current are shared static
 * state, so the storage and form tests set them before relying on them.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using JALVETOR.Indolence;
using Microsoft.Win32;
using Xunit;

namespace Tests
{
  public class AppSettingsTests
  {
    /// <summary>
    /// Each call gets a name no earlier run has used, so leftover values can't satisfy the asserts.
    /// </summary>
    static AppSettings NewSettings()
    {
      return new AppSettings("IndTest-" + Guid.NewGuid().ToString("N"));
    }

    [Fact]
    public void ValuesFormsControlsAndTreesComeBack()
    {
      AppSettings s = NewSettings();
      // Integer, string and bool values go under backslash paths and come back through typed
      // getters that take a default; the never-set Window\Missing yields its default 7.
      s.SetValue(@"Window\Zoom", 150);
      s.SetValue(@"Window\Title", "Pictures");
      s.SetValue(@"Window\Grid", true);
      Assert.Equal(150, s.GetInt(@"Window\Zoom", 100));
      Assert.Equal("Pictures", s.GetString(@"Window\Title", null));
      Assert.True(s.GetBool(@"Window\Grid", false));
      Assert.Equal(7, s.GetInt(@"Window\Missing", 7));

      Form form = new Form { Name = "MainForm", StartPosition = FormStartPosition.CenterScreen };
      Panel panel = new Panel { Name = "panel", Bounds = new Rectangle(5, 6, 70, 80) };
      CheckBox check = new CheckBox { Name = "check" };
      ComboBox combo = new ComboBox { Name = "combo", DropDownStyle = ComboBoxStyle.DropDownList };
      combo.Items.AddRange(new object[] { "a", "b", "c" });
      TreeView tree = new TreeView { Name = "tree" };
      tree.Nodes.Add("A").Nodes.AddRange(new[] { new TreeNode("A1"), new TreeNode("A2") });
      tree.Nodes.Add("B").Nodes.Add("B1");
      panel.Controls.AddRange(new Control[] { check, combo });
      form.Controls.AddRange(new Control[] { panel, tree });
      // The form is shown before Location and ClientSize are set, because CenterScreen placement
      // happens on Show and would move it.
      form.Show();
      form.Location = new Point(30, 40);
      form.ClientSize = new Size(300, 200);
      // This is the state the save calls must carry: box checked, third combo item, B expanded,
      // A\A2 selected.
      check.Checked = true;
      combo.SelectedIndex = 2;
      tree.Nodes[1].Expand();
      tree.SelectedNode = tree.Nodes[0].Nodes[1];
      s.SaveFormPos(form);
      s.SaveControlPos(panel);
      // The same States\ prefix has to be passed to RestoreControlStates below.
      s.SaveControlStates(panel, @"States\");
      s.SaveTreeView(tree, "view");
      // Saving again drops what was saved before, so the gone node B leaves no state behind.
      tree.Nodes.RemoveAt(1);
      tree.Nodes[0].Expand();
      s.SaveTreeView(tree, "view");
      form.Close();

      // The second set repeats the Names and tree of the first but none of its layout or state, so
      // only the stored values can make the asserts pass.
      Form form2 = new Form { Name = "MainForm", StartPosition = FormStartPosition.CenterScreen };
      Panel panel2 = new Panel { Name = "panel" };
      CheckBox check2 = new CheckBox { Name = "check" };
      ComboBox combo2 = new ComboBox { Name = "combo", DropDownStyle = ComboBoxStyle.DropDownList };
      combo2.Items.AddRange(new object[] { "a", "b", "c" });
      TreeView tree2 = new TreeView { Name = "tree" };
      tree2.Nodes.Add("A").Nodes.AddRange(new[] { new TreeNode("A1"), new TreeNode("A2") });
      tree2.Nodes.Add("B").Nodes.Add("B1");
      panel2.Controls.AddRange(new Control[] { check2, combo2 });
      form2.Controls.AddRange(new Control[] { panel2, tree2 });
      form2.Show();
      // Restoring after Show keeps the CenterScreen start position from overriding the restored
      // location.
      s.RestoreFormPos(form2);
      s.RestoreControlPos(panel2);
      s.RestoreControlStates(panel2, @"States\");
      s.RestoreTreeView(tree2, "view");
      // Pending window messages are processed before the restored layout is read.
      Application.DoEvents();
      Assert.Equal(new Point(30, 40), form2.Location);
      Assert.Equal(new Size(300, 200), form2.ClientSize);
      Assert.Equal(new Rectangle(5, 6, 70, 80), panel2.Bounds);
      Assert.True(check2.Checked);
      Assert.Equal(2, combo2.SelectedIndex);
      // A, expanded before the second save, comes back open, while B, recreated here, stays
      // closed.
      Assert.True(tree2.Nodes[0].IsExpanded);
      Assert.False(tree2.Nodes[1].IsExpanded);
      Assert.Equal(@"A\A2", tree2.SelectedNode.FullPath);
      form2.Close();
    }

    [Fact]
    public void DescribesTheProgramReadsItsResourcesAndKeepsXml()
    {
      AppSettings s = NewSettings();
      Assembly entry = Assembly.GetEntryAssembly();
      Version v = entry.GetName().Version;
      // All four strings come from the entry assembly's version: 2.3.45 would give 2.3, 45 and 2.3
      // Build 45.
      Assert.Equal(entry.GetName().Name, s.Name);
      Assert.Equal(v.Major + "." + v.Minor, s.Version);
      Assert.Equal(v.Build.ToString(), s.Build);
      Assert.Equal(string.Format("{0}.{1} Build {2}", v.Major, v.Minor, v.Build), s.VersionLong);

      // The program described here is the tests' own assembly rather than the runner.
      typeof(AppSettings).GetField("pAssembly", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(s, typeof(AppSettingsTests).Assembly);
      // These two now come from the assembly placed in pAssembly above.
      Assert.Equal("Tests of the Galleria libraries", s.Description);
      Assert.Equal("Copyright FENLATIX", s.Copyright);
      // The resource is looked up by its full manifest name, namespace prefix included.
      using (StreamReader r = new StreamReader(s.GetResourceStream("Tests.Resource.txt")))
        Assert.Equal("resource text", r.ReadToEnd().Trim());

      string file = Path.GetTempFileName();
      // An array written as XML reads back equal when its type is given; a file that doesn't exist
      // yields null rather than an exception.
      AppSettings.XmlWrite(new[] { "one", "two" }, file);
      Assert.Equal(new[] { "one", "two" }, (string[]) AppSettings.XmlRead(file, typeof(string[])));
      Assert.Null(AppSettings.XmlRead(file + ".missing", typeof(string[])));
    }
  }

  /// <summary>
  /// Serializable with public fields, so the stores can keep it as an object value and rebuild it.
  /// </summary>
  [Serializable]
  public class Note
  {
    public string Text;
    public int Stars;
  }

  public class StorageTests
  {
    [Fact]
    public void StoresKeepValuesAndObjects()
    {
      // Used in memory only here; no Filename is set for this part.
      AppStorageXML mem = new AppStorageXML();
      mem.Set("Count", 3);
      mem["Note"] = new Note { Text = "hi", Stars = 4 };
      Assert.True(mem.Exists("Count"));
      Assert.Equal(3, mem.GetInt("Count"));
      // An object is kept in the private pKeys table as a string starting with the «obj» marker,
      // which Get turns back into a Note.
      Assert.StartsWith("«obj»", (string) ((Hashtable) Ui.Field(mem, "pKeys"))["Note"]);
      Assert.Equal(4, ((Note) mem.Get("Note")).Stars);
      mem.Delete("Count");
      Assert.False(mem.Exists("Count"));
      // Once Delete removes the key, Get falls back to the given default.
      Assert.Equal("none", mem.Get("Count", "none"));
      // A Timer can't be stored, and Set reports that with ApplicationException.
      Assert.Throws<ApplicationException>(() => mem.Set("Timer", new Timer()));

      string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
      ((AppStorageXML) AppHelper.Storage).Filename = file;
      // AppHelper.Storage is shared, so it is pointed at a fresh file first.
      AppHelper.Storage.Set("Count", 5);
      AppHelper.Storage.Set("Name", "Galleria");
      AppHelper.Storage.Set("Note", new Note { Text = "kept", Stars = 2 });
      // Finish writes the store to its file; a new store on that file is installed before Begin
      // loads it, so the values checked come from disk.
      AppHelper.Finish();
      AppStorageXML next = new AppStorageXML { Filename = file };
      AppHelper.Storage = next;
      AppHelper.Begin();
      Assert.Equal(5, next.GetInt("Count"));
      Assert.Equal("Galleria", next.GetStr("Name"));
      Assert.Equal("kept", ((Note) next.Get("Note")).Text);

      // A unique path under SOFTWARE; names containing backslashes, such as Sub\Deep\Note, read
      // back under the same name.
      string basePath = @"SOFTWARE\IndTest-" + Guid.NewGuid().ToString("N");
      AppRegistry reg = new AppRegistry(basePath);
      reg.Set("Size", 12);
      reg.Set(@"Sub\Name", "abc");
      reg.Set(@"Sub\Deep\Note", new Note { Text = "deep", Stars = 1 });
      // Values reach the registry on Write; back reads them through a separate instance.
      reg.Write();
      AppRegistry back = new AppRegistry(basePath);
      back.Read();
      Assert.Equal(12, back.GetInt("Size"));
      Assert.Equal("abc", back.GetStr(@"Sub\Name"));
      Assert.Equal("deep", ((Note) back.Get(@"Sub\Deep\Note")).Text);
      // Delete takes effect in the registry without a Write, as third's Read shows, and leaves
      // Sub\Name in place.
      back.Delete("Size");
      AppRegistry third = new AppRegistry(basePath);
      third.Read();
      Assert.False(third.Exists("Size"));
      Assert.True(third.Exists(@"Sub\Name"));
    }

    [Fact]
    public void AppObjectRoundTrips()
    {
      string file = Path.GetTempFileName();
      // Three round trips: an XML file read back with the target type, a stream read back without
      // being told the type, and a text form.
      AppObject.WriteToXML(file, new[] { 1, 2, 3 });
      Assert.Equal(new[] { 1, 2, 3 }, (int[]) AppObject.ReadFromXML(file, typeof(int[])));
      MemoryStream ms = new MemoryStream();
      AppObject.WriteToStream(ms, new Note { Text = "s", Stars = 5 });
      // The stream is rewound so reading starts at the written object.
      ms.Position = 0;
      Assert.Equal(5, ((Note) AppObject.ReadFromStream(ms)).Stars);
      Assert.Equal("t", ((Note) AppObject.ReadFromText(AppObject.WriteToText(new Note { Text = "t" }))).Text);
    }
  }

  /// <summary>
  /// Gives both instances in FormTests the same Name and exposes the protected FormIsBusy as Busy.
  /// </summary>
  public class RememberedForm : AppForm
  {
    public RememberedForm()
    {
      Name = "RememberedForm";
      StartPosition = FormStartPosition.CenterScreen;
    }

    public bool Busy { get { return FormIsBusy; } set { FormIsBusy = value; } }
  }

  public class FormTests
  {
    [Fact]
    public void FormsComeBackWhereTheyWereClosed()
    {
      ((AppStorageXML) AppHelper.Storage).Filename = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
      // This run's storage file was set on the line above.
      RememberedForm f = new RememberedForm();
      f.Show();
      f.Location = new Point(50, 60);
      f.ClientSize = new Size(320, 240);
      // Busy disables the form and shows the wait cursor; clearing it enables the form again.
      f.Busy = true;
      Assert.False(f.Enabled);
      Assert.Equal(Cursors.WaitCursor, f.Cursor);
      f.Busy = false;
      Assert.True(f.Enabled);
      f.Close();
      // Closing records the place, Finish writes it out and Read loads it back, so the second form
      // gets its location from the file.
      AppHelper.Finish();
      AppHelper.Storage.Read();
      RememberedForm again = new RememberedForm();
      again.Show();
      Application.DoEvents();
      Assert.Equal(new Point(50, 60), again.Location);
      Assert.Equal(new Size(320, 240), again.ClientSize);
      again.Close();

      AppSettings.Current = null;
      // FormHelper.Add depends on AppSettings.Current; with it null the call throws
      // NullReferenceException.
      Assert.Throws<NullReferenceException>(() => FormHelper.Add(new Form()));
      AppSettings.Current = new AppSettings("IndTest-" + Guid.NewGuid().ToString("N"));
      Form plain = new Form { Name = "Plain", StartPosition = FormStartPosition.CenterScreen };
      // Both plain forms are registered before Show; closing the first stores 70,80, which the
      // second, with the same Name, gets on Show.
      FormHelper.Add(plain);
      plain.Show();
      plain.Location = new Point(70, 80);
      plain.Close();
      Form plain2 = new Form { Name = "Plain", StartPosition = FormStartPosition.CenterScreen };
      FormHelper.Add(plain2);
      plain2.Show();
      Application.DoEvents();
      Assert.Equal(new Point(70, 80), plain2.Location);
      plain2.Close();

      Control c = new Button { Bounds = new Rectangle(1, 2, 30, 40), Enabled = false };
      Control d = new Button();
      // ControlSettings records c's bounds and enabled state, and Apply puts them on d.
      new ControlSettings(c).Apply(d);
      Assert.Equal(new Rectangle(1, 2, 30, 40), d.Bounds);
      Assert.False(d.Enabled);
    }
  }
}

namespace Tests
{
  /// <summary>
  /// Property names match the suffixes of the control names in GuiTests, and each default must show
  /// up in its control once linked.
  /// </summary>
  public class Linked
  {
    public string Title { get; set; } = "A";
    public bool Shadow { get; set; }
    public int Mode { get; set; } = 2;
    public int Columns { get; set; } = 3;
    public int Size { get; set; } = 1;
    public string Folder { get; set; } = "/tmp";
  }

  public class StaticHandlers
  {
    /// <summary>
    /// Named for the control okButton and its Click event; EventHelper attaches it to that button.
    /// The count is static, so the test resets it.
    /// </summary>
    public static int Clicks;
    public static void okButton_HandleClick(object sender, EventArgs e) { Clicks++; }
  }

  public class InstanceHandlers
  {
    /// <summary>
    /// The same handler as an instance method, so clicks are counted per object.
    /// </summary>
    public int Clicks;
    public void okButton_HandleClick(object sender, EventArgs e) { Clicks++; }
  }

  public class GuiTests
  {
    [Fact]
    public void ControlsAreLinkedToPropertiesAndToEachOther()
    {
      Form form = new Form();
      // Each control name is a type prefix plus a Linked property name; each radio button holds
      // its Mode value in Tag.
      TextBox textTitle = new TextBox { Name = "textTitle" };
      CheckBox checkShadow = new CheckBox { Name = "checkShadow" };
      RadioButton radio1Mode = new RadioButton { Name = "radio1Mode", Tag = "1" };
      RadioButton radio2Mode = new RadioButton { Name = "radio2Mode", Tag = "2" };
      NumericUpDown numColumns = new NumericUpDown { Name = "numColumns" };
      ComboBox comboSize = new ComboBox { Name = "comboSize", DropDownStyle = ComboBoxStyle.DropDownList };
      comboSize.Items.AddRange(new object[] { "S", "M", "L" });
      IxvaNo.FileHistoryBox fileFolder = new IxvaNo.FileHistoryBox { Name = "fileFolder" };
      Panel group = new Panel { Name = "group" };
      group.Controls.AddRange(new Control[] { radio1Mode, radio2Mode });
      CheckBox checkA = new CheckBox { Name = "checkA" }, checkB = new CheckBox { Name = "checkB" };
      form.Controls.AddRange(new Control[] { textTitle, checkShadow, group, numColumns, comboSize, fileFolder, checkA, checkB });
      form.Show();

      Linked settings = new Linked();
      // Registers the box's Filename as its linked value, before AutoLinkProperties reaches
      // fileFolder.
      ComponentHelper.RegisterUserComponent(typeof(IxvaNo.FileHistoryBox).FullName, "Filename");
      GuiHelper gh = new GuiHelper(form) { PropertyObject = settings };
      // Values flow from settings to controls first: Mode 2 checks radio2Mode, whose Tag is 2, and
      // Size 1 selects the second combo item.
      gh.AutoLinkProperties();
      Assert.Equal("A", textTitle.Text);
      Assert.True(radio2Mode.Checked);
      Assert.Equal(3, numColumns.Value);
      Assert.Equal(1, comboSize.SelectedIndex);
      Assert.Equal("/tmp", fileFolder.Filename);

      // Edits then flow back: clicking radio1Mode sets Mode to its Tag 1, and combo index 2 sets
      // Size to 2.
      textTitle.Text = "B";
      checkShadow.Checked = true;
      radio1Mode.PerformClick();
      numColumns.Value = 5;
      comboSize.SelectedIndex = 2;
      Assert.Equal("B", settings.Title);
      Assert.True(settings.Shadow);
      Assert.Equal(1, settings.Mode);
      Assert.Equal(5, settings.Columns);
      Assert.Equal(2, settings.Size);

      // LinkChecked ties textTitle's Enabled to the box; LinkFocus moves focus to numColumns when
      // the box becomes checked.
      gh.LinkChecked(checkShadow, textTitle);
      gh.LinkFocus(checkShadow, numColumns);
      checkShadow.Checked = false;
      Assert.False(textTitle.Enabled);
      checkShadow.Checked = true;
      Assert.True(textTitle.Enabled);
      Assert.True(numColumns.Focused);

      // Link makes checkB follow checkA in both Checked and Enabled.
      gh.Link(checkA, checkB);
      checkA.Checked = true;
      Assert.True(checkB.Checked);
      checkA.Enabled = false;
      Assert.False(checkB.Enabled);

      // A menu item does not check itself when clicked; its helper turns it over.
      MenuItem menuShadow = new MenuItem("Shadow");
      // Shadow is true at this point, so the click ends with both the item and the property false.
      gh.LinkProperty("Shadow", menuShadow);
      menuShadow.PerformClick();
      Assert.False(menuShadow.Checked);
      Assert.False(settings.Shadow);

      using (Bitmap bm = new Bitmap(200, 24))
      using (Graphics g = Graphics.FromImage(bm))
      {
        Panel sep = new Panel { Size = new Size(200, 24) };
        g.Clear(Color.White);
        GuiHelper.DrawBevelLineCaption(g, "Index Page", sep);
        // Points near each end of the middle row must be the bevel colour, and some pixel with red
        // below 128 between x 10 and 59 shows the caption was drawn.
        Assert.Equal(SystemColors.ControlDark.ToArgb(), bm.GetPixel(4, 12).ToArgb());
        Assert.Equal(SystemColors.ControlDark.ToArgb(), bm.GetPixel(196, 12).ToArgb());
        bool text = false;
        for (int x = 10; x < 60; x++)
          for (int y = 0; y < 24; y++)
            text |= bm.GetPixel(x, y).R < 128;
        Assert.True(text);
      }
      form.Close();
    }

    [Fact]
    public void EventHelperAttachesAndDetachesNamedHandlers()
    {
      Form form = new Form();
      Button ok = new Button { Name = "okButton" };
      form.Controls.Add(ok);
      form.Show();
      // Handlers come from the object passed in; after RemoveHandlers a click no longer counts.
      EventHelper eh = new EventHelper(ok, new StaticHandlers());
      StaticHandlers.Clicks = 0;
      eh.AddHandlers();
      ok.PerformClick();
      Assert.Equal(1, StaticHandlers.Clicks);
      eh.RemoveHandlers();
      ok.PerformClick();
      Assert.Equal(1, StaticHandlers.Clicks);

      InstanceHandlers handlers = new InstanceHandlers();
      // Instance handlers count on that object only.
      new EventHelper(ok, handlers).AddHandlers();
      ok.PerformClick();
      Assert.Equal(1, handlers.Clicks);
      form.Close();
    }

    [Fact]
    public void HtmlStreamWriterWritesTheTagsItNames()
    {
      string file = Path.GetTempFileName();
      // Every tag gets class gal from the constructor; a null align adds no attribute.
      HtmlStreamWriter html = new HtmlStreamWriter(file, "gal");
      html.WriteHead("Trip", "site.css");
      // StartBody and the Write methods return the writer, so calls can chain.
      html.StartBody("bgcolor=\"#FFFFFF\"").WriteH1("One", "center").WriteH2("Two", null).WriteH3("Three", "left");
      // WriteP's third argument goes on a font tag placed inside the paragraph after a line break.
      html.WriteP("Plain", "right").WriteP("Font", null, "face=\"Arial\"");
      html.WriteImg("a.jpg", 10, 20);
      html.WriteMouseOverScript();
      // The button is an anchor whose mouse events call setImg, the script function written just
      // before, to swap n.gif and n2.gif.
      html.WriteButton("next.html", "next", "n.gif", "n2.gif", "Next");
      html.EndBody();
      html.Close();
      string text = File.ReadAllText(file);
      Assert.StartsWith("<html>", text);
      // The output must end with </html> followed by a line break.
      Assert.EndsWith("</html>" + Environment.NewLine, text);
      Assert.Contains("<link rel=\"stylesheet\" type=\"text/css\" href=\"site.css\">", text);
      Assert.Contains("<title>Trip</title>", text);
      Assert.Contains("<body class=\"gal\" bgcolor=\"#FFFFFF\">", text);
      Assert.Contains("<h1 class=\"gal\" align=\"center\">One</h1>", text);
      Assert.Contains("<h2 class=\"gal\">Two</h2>", text);
      Assert.Contains("<h3 class=\"gal\" align=\"left\">Three</h3>", text);
      Assert.Contains("<p class=\"gal\" align=\"right\">Plain</p>", text);
      Assert.Contains("<p class=\"gal\">" + Environment.NewLine + "<font class=\"gal\" face=\"Arial\">Font</font>", text);
      Assert.Contains("<img src=\"a.jpg\" width=\"10\" height=\"20\"></img>", text);
      Assert.Contains("function setImg( name, img )", text);
      Assert.Contains("<a href=\"next.html\" onMouseOver=\"setImg('next','n2.gif')\" onMouseOut=\"setImg('next','n.gif')\"><img src=\"n.gif\" name=\"next\" alt=\"Next\"", text);
    }

    [Fact]
    public void LogAndProgressDialogReportWhatIsDone()
    {
      Log.Filename = Path.GetTempFileName();
      TextWriter console = Console.Out;
      StringWriter captured = new StringWriter();
      // Console output is captured, and restored in finally so a failing call can't leave it
      // redirected.
      Console.SetOut(captured);
      try
      {
        Log.WriteLine("Picture {0} of {1}", 1, 2);
        Log.Write("done");
      }
      finally { Console.SetOut(console); }
      Assert.Contains("Picture 1 of 2", captured.ToString());
      // The file shows WriteLine adds a line break and Write does not, with the arguments
      // formatted into the text.
      Assert.Equal("Picture 1 of 2" + Environment.NewLine + "done", File.ReadAllText(Log.Filename));

      Form parent = new Form();
      parent.Show();
      // Showing with true disables the parent until Close, which also restores its default cursor.
      ProgressDialog progress = new ProgressDialog("Working", 3, true);
      progress.Show(parent, true);
      Assert.False(parent.Enabled);
      // pDialog is the helper's own form; its first control is the progress bar, raised from 0 to
      // 1 of 3.
      Form dialog = (Form) Ui.Field(progress, "pDialog");
      Assert.Equal("Working", dialog.Text);
      progress.Increment();
      Assert.Equal(1, ((ProgressBar) dialog.Controls[0]).Value);
      Assert.False(progress.Cancelled);
      Button cancel = null;
      foreach (Control c in dialog.Controls)
        if (c is Button) cancel = (Button) c;
      // Pressing the dialog's button sets Cancelled.
      cancel.PerformClick();
      Assert.True(progress.Cancelled);
      progress.Close();
      Assert.True(parent.Enabled);
      Assert.Equal(Cursors.Default, parent.Cursor);
      parent.Close();
    }
  }

  public class FileHistoryBoxTests
  {
    [Fact]
    public void HistoryIsKeptNewestFirstSavedAndBrowsed()
    {
      // Unique per run; SaveHistory writes under SOFTWARE, then this path, then the box's Name, as
      // the key opened below shows.
      string regPath = @"IndTest\" + Guid.NewGuid().ToString("N");
      Form form = new Form();
      IxvaNo.FileHistoryBox box = new IxvaNo.FileHistoryBox { Name = "hist", RegistryPath = regPath, MaxHistory = 3, PathOnly = false };
      form.Controls.Add(box);
      form.Show();
      int changed = 0;
      box.FileChanged += delegate { changed++; };
      // Four names with MaxHistory 3 leave the newest three, newest first, with /a dropped.
      foreach (string p in new[] { "/a", "/b", "/c", "/d" })
        box.Filename = p;
      ComboBox cb = (ComboBox) Ui.Field(box, "cbPath");
      Assert.Equal(new object[] { "/d", "/c", "/b" }, new ArrayList(cb.Items).ToArray());
      // Only a lower bound of one FileChanged per assignment is checked.
      Assert.True(changed >= 4);
      changed = 0;
      // Picking an older entry makes it current and moves it to the front, raising FileChanged
      // once.
      cb.SelectedIndex = 2;
      Assert.Equal("/b", box.Filename);
      Assert.Equal(new object[] { "/b", "/d", "/c" }, new ArrayList(cb.Items).ToArray());
      Assert.Equal(1, changed);

      string file = Path.GetTempFileName();
      // The file dialog is modal, so the answer is armed before the click; the timer fills in the
      // name and presses Open while PerformClick waits.
      Ui.AnswerFileDialog((FileDialog) Ui.Field(box, "pDlg"), file);
      ((Button) Ui.Field(box, "bChoose")).PerformClick();
      Assert.Equal(file, box.Filename);
      Assert.Equal(2, changed);
      // Three entries after the cap, stored as NumPaths.
      box.SaveHistory();
      using (RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\" + regPath + @"\hist"))
        Assert.Equal(3, key.GetValue("NumPaths"));

      form.Close();

      Form form2 = new Form();
      // A new box with the same Name and RegistryPath loads the saved history when shown, current
      // file first.
      IxvaNo.FileHistoryBox again = new IxvaNo.FileHistoryBox { Name = "hist", RegistryPath = regPath };
      form2.Controls.Add(again);
      form2.Show();
      Assert.Equal(file, again.Filename);
      Assert.Equal(new object[] { file, "/b", "/d" }, new ArrayList(((ComboBox) Ui.Field(again, "cbPath")).Items).ToArray());

      // With PathOnly, the chosen name's folder becomes Filename and the file part is dropped.
      again.PathOnly = true;
      string folder = Path.GetDirectoryName(file);
      Ui.AnswerFileDialog((FileDialog) Ui.Field(again, "pDlg"), Path.Combine(folder, "Select a path"));
      ((Button) Ui.Field(again, "bChoose")).PerformClick();
      Assert.Equal(folder, again.Filename);

      // A path too long for the box is shown with a leading ... and its end kept.
      again.Filename = Path.Combine(Path.GetTempPath(), "a-rather-long-folder-name-" + new string('x', 120) + "-end");
      ComboBox shown = (ComboBox) Ui.Field(again, "cbPath");
      Assert.StartsWith("...", shown.Text);
      Assert.EndsWith("-end", shown.Text);
      form2.Close();
    }
  }
}
