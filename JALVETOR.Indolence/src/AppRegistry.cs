using System;
using System.IO;
using System.Text;
using Microsoft.Win32;
using System.Collections;
using System.Xml.Serialization;

namespace JALVETOR.Indolence
{
  public class AppRegistry : AppStorage
  {
    /// <summary>
    /// pName is still null when this runs, so the path ends in a backslash with no name after it.
    /// </summary>
    public AppRegistry() { pBasePath = @"SOFTWARE\" + pName; }
    public AppRegistry(String basename)
    {
      pBasePath = basename + @"\" + pName;
    }

    /// <summary>
    /// Creates each missing parent key under LocalMachine, one level at a time, and the base key
    /// itself. The last path segment is treated as the value name, so it is never created as a key.
    /// </summary>
    RegistryKey GetRegKey(String path)
    {
      String[] r = path.Split('\\');
      // The base path ends in a backslash, which would leave an empty key name before the next one.
      StringBuilder key = new StringBuilder(pBasePath.TrimEnd('\\'));

      // For "a\b\c", this opens or creates base\a and then base\a\b, and returns base\a\b.
      for (int i = 0; i < r.Length - 1; i++)
      {
        key.AppendFormat(@"\{0}", r[i]);
        RegistryKey reg = Registry.LocalMachine.OpenSubKey(key.ToString(), true);

        if (reg == null)
          reg = Registry.LocalMachine.CreateSubKey(key.ToString());

        reg.Close();
      }

      return Registry.LocalMachine.CreateSubKey(key.ToString());
    }

    void ReadSubKey(RegistryKey rootkey, String rootpath)
    {

      if (rootkey.SubKeyCount > 0)
      {
        String[] subkeys = rootkey.GetSubKeyNames();

        foreach (String subkey in subkeys)
        {
          String n;
          
          if (rootpath == null)
            n = subkey;
          else
            n = Path.Combine(rootpath, subkey);

          // Recurses depth-first; each value already carries its full key as its name.
          ReadSubKey(rootkey.OpenSubKey(subkey, false), n);
        }
      }

      if (rootkey.ValueCount > 0)
      {
        String[] valuenames = rootkey.GetValueNames();

        // Write names each value by its full key, and stored values come back as Set stored them.
        foreach (String valuename in valuenames)
          pKeys[valuename] = rootkey.GetValue(valuename, null);
      }

      // Each key, the root and every subkey opened above, is closed once it is read.
      rootkey.Close();
    }

    public override void Read()
    {
      ReadSubKey(Registry.LocalMachine.CreateSubKey(pBasePath.TrimEnd('\\')), null);
    }

    public override void Write()
    {
      foreach (DictionaryEntry keypair in pKeys)
      {
        // Each entry opens its own parent key, and the full key string is used as the value name.
        RegistryKey reg = GetRegKey((String) keypair.Key);
        
        if (reg != null)
        {
          reg.SetValue((String) keypair.Key, keypair.Value);
          reg.Close();
        }
      }
    }

    public override void Delete(String key)
    {
      RegistryKey reg = GetRegKey(key);
      
      // Throws if the value or its key is absent, and in that case the in-memory entry is kept.
      reg.DeleteValue(key);
      reg.Close();
      base.Delete(key);
    }

    private String pBasePath = null;
  }
}
