using System;
using System.IO;
using System.Resources;
using System.Collections;
using System.Xml.Serialization;

namespace JALVETOR.Indolence
{
  public class AppStorageXML : AppStorage
  {
    /// <summary>
    /// Serializable pair, because Hashtable itself cannot be written by XmlSerializer, which also
    /// needs the type to be public.
    /// </summary>
    public class KeyValuePair
    {
      public KeyValuePair() { }

      public KeyValuePair(String key, Object value)
      {
        Key = key;
        Value = value;
      }

      public String Key
      {
        set { pKey = value; }
        get { return pKey; }
      }

      public Object Value
      {
        set { pValue = value; }
        get { return pValue; }
      }

      private String pKey = null;
      private Object pValue = null;
    }

    public AppStorageXML() { }

    public String Filename
    {
      get { return pFilename; }
      set { pFilename = value; }
    }

    private String pFilename = "settings.xml";

    public override void Read()
    {
      KeyValuePair[] kv = (KeyValuePair[]) AppObject.ReadFromXML(Filename, typeof(KeyValuePair[]));

      // A null result, such as when there is no file, leaves the current keys untouched.
      if (kv == null) return;

      // Values come back as Set stored them, objects already inside their markers.
      foreach (KeyValuePair p in kv)
        pKeys[p.Key] = p.Value;
    }

    public override void Write()
    {
      // An empty store deletes the file rather than writing an empty array.
      if (pKeys.Count > 0)
      {
        KeyValuePair[] t = new KeyValuePair[pKeys.Count];
        int i = 0;

        foreach (DictionaryEntry keypair in pKeys)
          t[i++] = new KeyValuePair((String) keypair.Key, keypair.Value);

        AppObject.WriteToXML(Filename, t);
      }
      else
        File.Delete(Filename);
    }
  }
}
