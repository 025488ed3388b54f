/*
 * Tracks a number of remaining uses that each Activate spends, with -1 meaning unlimited.
 * Purchases add to the count. Each purchase and each spent use is saved through the owning
 * Licenses, whose encoder calls Encode to store the name and a 32-bit count.
 */
using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /*
   * Counter: consumed by each activation of the feature  */

  public class FeatureCounter : IFeature
  {
    public static int Infinite = -1;

    public FeatureCounter(Licenses lic)
    {
      pParent = lic;
    }
    public FeatureCounter(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }
    public FeatureCounter(Licenses lic, string name, int n) : this(lic,name)
    {
      Counter = n;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;
    private int pCounter = 0;

    public string Type { get { return "Counter"; } }
    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public void Purchase(IFeature newFeature)
    {
      FeatureCounter nf = newFeature as FeatureCounter;
      // don't overwrite infinite counters
      Counter += nf.Counter;
      pParent.SaveInstalledFeatures();
    }

    public IFeature Clone()
    {
      return new FeatureCounter(pParent,Name, Counter);
    }

    public void Encode(Bitstream stream)
    {
      stream.Add(Name);
      stream.Add(Counter, 32);
    }

    public void Decode(Bitstream stream)
    {
      pName = stream.ReadText();
      Counter = stream.ReadBits(32);
    }

    public bool IsValid { get { return (IsInfinite || (Counter>0)); } }

    public void Activate()
    {
      // Only a valid, finite counter is decremented and saved: 3 becomes 2, an unlimited one stays
      // at -1, and 0 is left alone.
      if (IsValid)
        if (!IsInfinite)
        {
          Counter = Counter-1;
          pParent.SaveInstalledFeatures();
        }
    }

    public void Start() {}
    public void Stop()  {}

    #endregion

    public object Value { get { return Counter; } }
    public int Counter
    {
      // Once the counter holds Infinite, every later assignment is ignored, so an unlimited
      // counter cannot be reduced or overwritten.
      set { if (pCounter!=Infinite) pCounter = value; }
      get { return pCounter; }
    }
    public bool IsInfinite { get { return (Counter == Infinite); } }

    public override string ToString()
    {
      if (IsInfinite)
        return string.Format("{0}: Unlimited usages", Name, Counter);
      else
        return string.Format("{0}: {1} usages remaining", Name, Counter);
    }
  }
}
