/*
 * Holds a number of minutes of use, with -1 meaning unlimited, and is valid while any minutes
 * remain or it is unlimited. Purchasing adds the other timer's minutes and saves the owning
 * Licenses. Encode and Decode store the name and a 32-bit count. Nothing in this class reduces the
 * remaining time.
 */
using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /*
   * Timer: a number of minutes of use remaining  */

  public class FeatureTimer : IFeature
  {
    public static int Infinite = -1;

    public FeatureTimer(Licenses lic)
    {
      pParent = lic;
    }
    public FeatureTimer(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }
    public FeatureTimer(Licenses lic, string name, int minutes) : this(lic,name)
    {
      Remaining = minutes;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;
    private int pRemaining = 0;

    public string Type { get { return "Timer"; } }

    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public void Purchase(IFeature newFeature)
    {
      FeatureTimer nf = newFeature as FeatureTimer;
      // For example, 30 remaining minutes plus a purchase of 60 gives 90.
      Remaining += nf.Remaining;
      pParent.SaveInstalledFeatures();
    }

    public IFeature Clone()
    {
      // The clone carries the same owner, name and minutes.
      return new FeatureTimer(pParent,Name, Remaining);
    }

    public void Encode(Bitstream stream)
    {
      stream.Add(Name);
      stream.Add(Remaining, 32);
    }

    public void Decode(Bitstream stream)
    {
      pName = stream.ReadText();
      Remaining = stream.ReadBits(32);
    }

    public bool IsValid { get { return (IsInfinite || Remaining>0); } }

    public void Activate() {}
    public void Start() {}
    public void Stop()  {}

    #endregion
    public object Value { get { return Remaining; } }
    public int Remaining
    {
      set { pRemaining = value; }
      get { return pRemaining; }
    }
    public bool IsInfinite { get { return (pRemaining == Infinite); } }

    public override string ToString()
    {
      if (IsInfinite)
        return string.Format("{0}: Unlimited time", Name);
      else
        return string.Format("{0}: {1} minutes remaining", Name, Remaining);
    }
  }
}
