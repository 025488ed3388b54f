/*
 * Keeps features in one Hashtable under two keys each, the insertion index and the name, so they
 * can be looked up by name or enumerated in order. Count halves the table size, Add uses that
 * count as the next index, and the nested enumerator walks indexes 0 to Count-1.
 */
using System;
using System.Text;
using System.Collections;

namespace JALVETOR.Dispensation
{
  public class FeatureList : IEnumerable
  {
    public FeatureList()
    {
    }

    Hashtable pHash = new Hashtable();

    public void Clear()
    {
      pHash.Clear();
    }

    public int Count
    {
      get { return pHash.Count / 2; }
    }

    public void Add(IFeature obj)
    {
      // Adding a feature whose name is already present makes Hashtable.Add throw on the name key.
      pHash.Add(pHash.Count/2, obj);
      pHash.Add(obj.Name, obj);
    }

    public bool Contains(string name)
    {
      if (pHash[name] != null)
        return true;

      return false;
    }

    public IFeature Get(string name)
    {
      // An unknown name returns null, and Contains relies on that same null.
      return (IFeature) pHash[name];
    }
    public IFeature this[string name]
    {
      get { return Get(name); }
    }

    public override string ToString()
    {
      StringBuilder sb = new StringBuilder();

      foreach(IFeature f in this)
      {
        sb.AppendFormat("{0} ({1}): {2}\n", f.Name, f.Type, (f.IsValid ? "Enabled" : "Not Enabled"));
      }

      return sb.ToString();
    }

    public IEnumerator GetEnumerator()
    {
      return new SimpleListEnumerator(this);
    }

    private class SimpleListEnumerator : IEnumerator
    {
      public SimpleListEnumerator(FeatureList list)
      {
        pList = list;
      }

      private FeatureList pList = null;
      private int index = -1;

      public void Reset()
      {
        index = -1;
      }

      public object Current
      {
        get
        {
          if ((index >= 0) && (index < pList.Count))
            return pList.pHash[index];

          return null;
        }
      }

      public bool MoveNext()
      {
        index++;
        return (index < pList.Count);
      }
    }   
  }
}
