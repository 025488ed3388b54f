using System;
using System.Drawing;
using System.Windows.Forms;

namespace JALVETOR.Dispensation
{
  /// <summary>
  /// Asks for a user name and a registration code and purchases it through Licenses. A refusal is
  /// shown in the dialog, which stays open; success closes it with OK.
  /// </summary>
  public class RegistrationDialog : Form
  {
    private Licenses pLicenses;
    private Label labelUserName = new Label();
    private TextBox textUserName = new TextBox();
    private Label labelCode = new Label();
    private TextBox textCode = new TextBox();
    private Label labelMessage = new Label();
    private Button buttonRegister = new Button();
    private Button buttonCancel = new Button();

    public RegistrationDialog(Licenses licenses)
    {
      pLicenses = licenses;
      Text = "Enter Registration Code - " + licenses.AppName;
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = MinimizeBox = ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterParent;
      ClientSize = new Size(400, 170);

      labelUserName.Text = "User name:";
      labelUserName.Location = new Point(10, 14);
      labelUserName.AutoSize = true;
      textUserName.Name = "textUserName";
      textUserName.SetBounds(130, 10, 260, 20);
      textUserName.Text = licenses.UserName;
      labelCode.Text = "Registration code:";
      labelCode.Location = new Point(10, 44);
      labelCode.AutoSize = true;
      textCode.Name = "textCode";
      textCode.SetBounds(130, 40, 260, 20);
      labelMessage.Name = "labelMessage";
      labelMessage.SetBounds(10, 72, 380, 50);
      labelMessage.ForeColor = Color.DarkRed;
      buttonRegister.Name = "buttonRegister";
      buttonRegister.Text = "&Register";
      buttonRegister.SetBounds(214, 132, 84, 26);
      buttonRegister.Click += new EventHandler(buttonRegister_Click);
      buttonCancel.Name = "buttonCancel";
      buttonCancel.Text = "Cancel";
      buttonCancel.SetBounds(306, 132, 84, 26);
      buttonCancel.DialogResult = DialogResult.Cancel;
      Controls.AddRange(new Control[] { labelUserName, textUserName, labelCode, textCode, labelMessage, buttonRegister, buttonCancel });
      AcceptButton = buttonRegister;
      CancelButton = buttonCancel;
    }

    private void buttonRegister_Click(object sender, EventArgs e)
    {
      try
      {
        // Purchase throws ApplicationException for an unknown product, LicenseException otherwise.
        pLicenses.Purchase(textUserName.Text.Trim(), textCode.Text.Trim());
      }
      catch (ApplicationException ex)
      {
        labelMessage.Text = ex.Message;
        return;
      }
      MessageBox.Show(this, "Thank you for registering " + pLicenses.AppName + ".", Text);
      DialogResult = DialogResult.OK;
    }
  }
}
