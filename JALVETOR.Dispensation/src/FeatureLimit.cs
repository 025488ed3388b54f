using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /**
   * A limit is similar to a counter, except that the value never decreases
   * as it's continually used. Creating a FeatureLimit is extremly useful
   * for features like "Number of Charts" that are checked to see if someone
   * is *not* exceeding a predefined limit.  */

  public class FeatureLimit : IFeature
  {
    /// <summary>
    /// -1 is the value this class names as unlimited.
    /// </summary>
    public static int Infinite = -1;

    public FeatureLimit(Licenses lic)
    {
      pParent = lic;
    }
    public FeatureLimit(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }
    public FeatureLimit(Licenses lic, string name, int n) : this(lic,name)
    {
      Limit = n;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;
    private int pLimit = 0;

    public string Type { get { return "Limit"; } }
    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public void Purchase(IFeature newFeature)
    {
      FeatureLimit nf = newFeature as FeatureLimit;
      // A purchase can only raise the limit. For example, a limit of 10 with a purchase of 5 stays
      // 10, and nothing is saved.
      if (nf.Limit>Limit)
      {
        Limit = nf.Limit;
        pParent.SaveInstalledFeatures();
      }
    }

    public IFeature Clone()
    {
      return new FeatureLimit(pParent,Name, Limit);
    }

    /// <summary>
    /// Name first, then the limit as 32 bits. Decode reads them in the same order.
    /// </summary>
    public void Encode(Bitstream stream)
    {
      stream.Add(Name);
      stream.Add(Limit, 32);
    }

    public void Decode(Bitstream stream)
    {
      pName = stream.ReadText();
      Limit = stream.ReadBits(32);
    }

    /// <summary>
    /// Only a positive limit counts as licensed.
    /// </summary>
    public bool IsValid { get { return (Limit > 0); } }

    /// <summary>
    /// Using the feature consumes nothing. The value is only read through Limit or Value.
    /// </summary>
    public void Activate() {}

    public void Start() {}
    public void Stop()  {}

    #endregion

    public object Value { get { return Limit; } }
    public int Limit
    {
      set { pLimit = value; }
      get { return pLimit; }
    }

    public override string ToString()
    {
      return string.Format("{0}:  {1}", Name, Limit);
    }
  }
}
