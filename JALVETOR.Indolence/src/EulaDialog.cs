using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  /// <summary>
  /// Shows the licence agreement read from LicenseFilename in the program's folder. ShowDialog
  /// returns OK only when the user accepts it.
  /// </summary>
  public class EulaDialog : Form
  {
    private TextBox pText = new TextBox();
    private string pLicenseFilename = null;

    public EulaDialog()
    {
      Text = "License Agreement";
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = MinimizeBox = false;
      StartPosition = FormStartPosition.CenterScreen;
      ClientSize = new Size(520, 400);

      pText.Name = "textLicense";
      pText.Multiline = true;
      pText.ReadOnly = true;
      pText.ScrollBars = ScrollBars.Vertical;
      pText.SetBounds(10, 10, 500, 340);
      Button accept = new Button();
      accept.Name = "buttonAccept";
      accept.Text = "I &Accept";
      accept.SetBounds(330, 362, 86, 26);
      accept.DialogResult = DialogResult.OK;
      Button decline = new Button();
      decline.Name = "buttonDecline";
      decline.Text = "I &Decline";
      decline.SetBounds(424, 362, 86, 26);
      decline.DialogResult = DialogResult.Cancel;
      Controls.AddRange(new Control[] { pText, accept, decline });
      CancelButton = decline;
    }

    public string LicenseFilename
    {
      get { return pLicenseFilename; }
      set
      {
        pLicenseFilename = value;
        pText.Text = File.ReadAllText(Path.Combine(Application.StartupPath, value)).Replace("\r\n", "\n").Replace("\n", "\r\n");
        pText.Select(0, 0);
      }
    }
  }
}
