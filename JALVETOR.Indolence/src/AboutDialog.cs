using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  /// <summary>
  /// The program's name and version from AppSettings.Current, the registration text, and the URL
  /// as a link that opens it.
  /// </summary>
  public class AboutDialog : Form
  {
    private Label pProduct = new Label();
    private Label pRegistration = new Label();
    private LinkLabel pLink = new LinkLabel();

    public AboutDialog()
    {
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = MinimizeBox = ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterParent;
      ClientSize = new Size(400, 200);

      AppSettings app = AppSettings.Current;
      Text = "About " + app.Name;
      pProduct.Name = "labelProduct";
      pProduct.Text = app.Name + " " + app.VersionLong;
      pProduct.Font = new Font(Font.FontFamily, 12, FontStyle.Bold);
      pProduct.SetBounds(10, 10, 380, 24);
      pRegistration.Name = "labelRegistration";
      pRegistration.SetBounds(10, 42, 380, 90);
      pLink.Name = "linkURL";
      pLink.SetBounds(10, 136, 380, 20);
      pLink.LinkClicked += new LinkLabelLinkClickedEventHandler(pLink_LinkClicked);
      Button ok = new Button();
      ok.Text = "OK";
      ok.SetBounds(306, 164, 84, 26);
      ok.DialogResult = DialogResult.OK;
      Controls.AddRange(new Control[] { pProduct, pRegistration, pLink, ok });
      AcceptButton = CancelButton = ok;
    }

    private void pLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
    {
      Process.Start(pLink.Text);
    }

    public string URL
    {
      get { return pLink.Text; }
      set { pLink.Text = value; }
    }

    public string Registration
    {
      get { return pRegistration.Text; }
      set { pRegistration.Text = value; }
    }
  }
}
