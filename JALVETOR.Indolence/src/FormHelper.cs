/*
 * Saves and restores form positions through AppSettings.Current by hooking each added form's Load
 * and Closing events. AppSettings.Current is read anew at each event, so it must stay set after
 * Add.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  // Class for saving and restoring Window Position.
  public class FormHelper
  {
    private FormHelper(Form form)
    {
    }

    public static void Add(Form form)
    {
      if (AppSettings.Current == null)
        throw new NullReferenceException("You must first set AppSettings.Current before using FormHelper.Add");

      form.Load += new EventHandler(HandleFormLoad);
      form.Closing += new CancelEventHandler(HandleFormClosing);
    }

    private static void HandleFormLoad(object sender, EventArgs e)
    {
      AppSettings.Current.RestoreFormPos((Form)sender);
    }

    private static void HandleFormClosing(object sender, CancelEventArgs e)
    {
      AppSettings.Current.SaveFormPos((Form)sender);
    }
  }
}
