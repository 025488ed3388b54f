/*
 * Keeps settings by name in a Hashtable that subclasses fill in Read and persist in Write. Set
 * stores primitive values as they are and wraps any other serializable value, strings included, as
 * AppObject.WriteToText output between two marker strings. Get detects those markers and rebuilds
 * the object with AppObject.ReadFromText. The typed getters and the indexer all go through Get and
 * Set.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace JALVETOR.Indolence
{
  public abstract class AppStorage
  {
    public AppStorage() { }

    public AppStorage(string name) { pName = name; }

    public abstract void Write();
    public abstract void Read();

    public virtual void Set(String key, Object value)
    {
      Object newvalue;
      Type t = value.GetType();

      if (t.IsPrimitive)
      {
        newvalue = value;
      }
      else
      {
        // A value that is neither primitive nor serializable is rejected before the table changes.
        if (!t.IsSerializable)
          throw new ApplicationException("Value object cannot be serialized.");

        newvalue = "«obj»" +
                    AppObject.WriteToText(value) + "«/obj»";
      }

      if (Exists(key))
        pKeys[key] = newvalue;
      else
        pKeys.Add(key, newvalue);
    }

    public virtual Object Get(String key, Object defvalue)
    {
      if (Exists(key))
      {
        Object r = pKeys[key];

        if (r != null)
        {
          String x = r.ToString();

          if (x.StartsWith("«obj»") && x.EndsWith("«/obj»"))
          {
            // Strips the 5-character opening marker and the 6-character closing marker:
            // "«obj»abc«/obj»" has length 14, so Substring(5, 3) yields "abc".
            x = x.Substring(5, x.Length - 11);
            return AppObject.ReadFromText(x);
          }
        }

        return r;
      }
      
      return defvalue;
    }

    public virtual Boolean Exists(String key)
    {
      return pKeys.ContainsKey(key);
    }

    public virtual void Delete(String key)
    {
      if (Exists(key))
        pKeys.Remove(key);
    }

    public Object Get(String key) { return Get(key, null); }
    public String GetStr(String key) { return Get(key).ToString(); }
    /// <summary>
    /// For a missing key Get returns null, which Convert turns into 0 here and into false in
    /// GetBool.
    /// </summary>
    public int GetInt(String key) { return Convert.ToInt32(Get(key)); }
    public Boolean GetBool(String key) { return Convert.ToBoolean(Get(key)); }

    public Object this[String key]
    {
      get { return Get(key, null); }
      set { Set(key, value); }
    }

    protected String pName = null;
    protected Hashtable pKeys = new Hashtable();
  }
}
