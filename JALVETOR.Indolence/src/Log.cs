/*
 * Static logger that appends text to the file named by Filename; a relative name resolves against
 * the current directory. Every call opens, appends and closes the file, and an IOException is
 * ignored, so that message is lost from the file. WriteLine also echoes to the console.
 */
using System;
using System.IO;

namespace JALVETOR.Indolence
{
	public class Log
	{
        #region Private/Static member variables
        private static string pFilename = "Logfile.txt";
        private Log() 
        {
        }
        #endregion

        #region Writing functions
        /// <summary>
        /// Writes to the file only, with no console echo and no line break.
        /// </summary>
        public static void Write(string s)
        {
            try 
            {
                StreamWriter sw = File.AppendText(Filename);
                sw.Write(s);
                sw.Close();
            }
            catch( IOException )
            {
            }
        }
        
        public static void WriteLine(string fmt, params object[] parms)
        {
            // Write to console if you can...
            Console.WriteLine(fmt, parms);

            // Write to file if you can...
            try 
            {
                StreamWriter sw = File.AppendText(Filename);
                sw.AutoFlush = true;
                sw.WriteLine(fmt, parms);
                sw.Close();
            }
            catch( IOException )
            {
            }
        }

        public static void Debug(string fmt, params object[] parms)
        {
        }

        #endregion

        #region Properties

        public static string Filename
        {
            get { return pFilename; }
            set { pFilename = value; }
        }
        #endregion
    }
}
