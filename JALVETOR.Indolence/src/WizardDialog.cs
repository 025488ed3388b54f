using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  /// <summary>
  /// A wizard: a picture down the left side, the current page's title above it, and Back, Next (or
  /// the finish text on the last page) and Cancel below. Finish closes with OK.
  /// </summary>
  public class WizardDialog : Form
  {
    private PictureBox pSidebar = new PictureBox();
    private Label pTitle = new Label();
    private Panel pPanel = new Panel();
    private Button pBack = new Button();
    private Button pNext = new Button();
    private Button pCancel = new Button();
    private ArrayList pPages = new ArrayList();
    private string pFinishText = "&Finish";
    private int pIndex = -1;

    public WizardDialog(string title)
    {
      Text = title;
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = MinimizeBox = ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterParent;
      ClientSize = new Size(620, 470);

      pSidebar.SetBounds(0, 0, 150, 420);
      pSidebar.SizeMode = PictureBoxSizeMode.StretchImage;
      pTitle.SetBounds(160, 8, 450, 28);
      pTitle.Font = new Font(Font.FontFamily, 12, FontStyle.Bold);
      pPanel.SetBounds(160, 40, 450, 375);
      pBack.Name = "buttonBack";
      pBack.Text = "< &Back";
      pBack.SetBounds(340, 432, 84, 26);
      pBack.Click += new EventHandler(HandleBack);
      pNext.Name = "buttonNext";
      pNext.SetBounds(428, 432, 84, 26);
      pNext.Click += new EventHandler(HandleNext);
      pCancel.Name = "buttonCancel";
      pCancel.Text = "Cancel";
      pCancel.SetBounds(526, 432, 84, 26);
      pCancel.DialogResult = DialogResult.Cancel;
      Controls.AddRange(new Control[] { pSidebar, pTitle, pPanel, pBack, pNext, pCancel });
      CancelButton = pCancel;
      Load += new EventHandler(HandleLoad);
    }

    public Image SidebarImage
    {
      get { return pSidebar.Image; }
      set { pSidebar.Image = value; }
    }

    /// <summary>
    /// The WizardPage objects, in order.
    /// </summary>
    public ArrayList Pages { get { return pPages; } }

    public string FinishText
    {
      get { return pFinishText; }
      set { pFinishText = value; }
    }

    private void ShowPage(int index)
    {
      if (index < 0 || index >= pPages.Count)
        return;
      pIndex = index;
      WizardPage page = (WizardPage) pPages[index];
      pPanel.Controls.Clear();
      page.Page.Dock = DockStyle.Fill;
      pPanel.Controls.Add(page.Page);
      pTitle.Text = page.Title;
      pBack.Enabled = index > 0;
      pNext.Text = (index == pPages.Count - 1) ? FinishText : "&Next >";
      page.Page.Focus();
    }

    private void HandleLoad(object sender, EventArgs e)
    {
      ShowPage(0);
    }

    private void HandleBack(object sender, EventArgs e)
    {
      ShowPage(pIndex - 1);
    }

    private void HandleNext(object sender, EventArgs e)
    {
      // Leaving the page validates its controls, so their last edits reach the linked properties.
      ValidateChildren();
      if (pIndex < pPages.Count - 1)
        ShowPage(pIndex + 1);
      else
        DialogResult = DialogResult.OK;
    }
  }
}
