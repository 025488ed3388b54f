/*
 * Holds the single static storage object that forms share; Begin reads it and Finish writes it.
 */
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
    public class AppHelper
    {
        private AppHelper()
        {
        }

        public static void Begin()
        {
            Storage.Read();
        }

        public static void Finish()
        {
            Storage.Write();
        }

        public static AppStorage Storage = new AppStorageXML();
    }
}
