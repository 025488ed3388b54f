using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  /// <summary>
  /// One page of a WizardDialog: the control shown, its title and the help behind F1.
  /// </summary>
  public class WizardPage
  {
    public WizardPage(UserControl page, string title, HelpProvider help)
    {
      Page = page;
      Title = title;
      Help = help;
    }

    public UserControl Page;
    public string Title;
    public HelpProvider Help;
  }
}
