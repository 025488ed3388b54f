using System;
using System.Drawing;
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  /// <summary>
  /// The form ProgressDialog wraps: the caption as its title, a bar of count steps and, when it
  /// can be cancelled, a Cancel button that sets DialogResult to Cancel.
  /// </summary>
  internal class ProgressDialogInternal : Form
  {
    private ProgressBar pBar = new ProgressBar();

    public ProgressDialogInternal(string caption, int count, bool canCancel)
    {
      Text = caption;
      FormBorderStyle = FormBorderStyle.FixedDialog;
      ControlBox = MaximizeBox = MinimizeBox = ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterScreen;
      ClientSize = new Size(320, canCancel ? 76 : 40);
      pBar.SetBounds(10, 10, 300, 20);
      pBar.Maximum = Math.Max(count, 1);
      pBar.Step = 1;
      Controls.Add(pBar);
      if (canCancel)
      {
        Button cancel = new Button();
        cancel.Text = "Cancel";
        cancel.SetBounds(235, 42, 75, 24);
        cancel.Click += new EventHandler(cancel_Click);
        Controls.Add(cancel);
      }
    }

    private void cancel_Click(object sender, EventArgs e)
    {
      DialogResult = DialogResult.Cancel;
    }

    public void Increment()
    {
      pBar.PerformStep();
    }
  }
}
