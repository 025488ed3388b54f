/*
 * Grants a feature until a fixed date and time, with DateTime.MaxValue standing for no expiry.
 * Purchasing another expiration keeps whichever date is later and saves the owning Licenses.
 * Validity compares the date with the current clock on each check, so nothing needs to be
 * consumed.
 */
using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /*
   * Expiration: consumed by the passing of time (1 year, etc.)  */

  public class FeatureExpiration : IFeature
  {
    public static int Infinite = -1;

    public FeatureExpiration(Licenses lic)
    {
      pParent = lic;
    }
    public FeatureExpiration(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }
    public FeatureExpiration(Licenses lic, string name, DateTime exp) : this(lic,name)
    {
      ExpiresOn = exp;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;
    private DateTime pExpiresOn = DateTime.MinValue;
    private DateTime pStarted;

    public string Type { get { return "Expiration"; } }

    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public void Purchase(IFeature newFeature)
    {
      FeatureExpiration nf = newFeature as FeatureExpiration;
      // An earlier or equal date changes nothing and triggers no save.
      if (nf.ExpiresOn>ExpiresOn)
      {
        ExpiresOn = nf.ExpiresOn;
        pParent.SaveInstalledFeatures();
      }
    }

    public IFeature Clone()
    {
      return new FeatureExpiration(pParent,Name, ExpiresOn);
    }

    public void Encode(Bitstream stream)
    {
      stream.Add(Name);
      // The date is stored as current-culture short date and short time text, so seconds are
      // dropped and reading it back relies on the same culture.
      stream.Add(ExpiresOn.ToShortDateString());
      stream.Add(ExpiresOn.ToShortTimeString());
    }

    public void Decode(Bitstream stream)
    {
      pName = stream.ReadText();
      string ds = stream.ReadText();
      string ts = stream.ReadText();
      ExpiresOn = DateTime.Parse(ds + " " + ts);
    }

    /// <summary>
    /// An expiry exactly equal to now still counts as valid.
    /// </summary>
    public bool IsValid { get { return (IsInfinite || (ExpiresOn>=DateTime.Now)); } }

    public void Activate()
    {
      pStarted = DateTime.Now;
    }

    public void Start() {}
    public void Stop()  {}

    #endregion

    public object Value { get { return ExpiresOn; } }

    public DateTime ExpiresOn
    {
      set { pExpiresOn = value; }
      get { return pExpiresOn; }
    }

    public int RemainingDays
    {
      get {
        if (IsInfinite)
          return Infinite;

        TimeSpan ts = ExpiresOn - DateTime.Now;
        // TimeSpan.Days truncates toward zero: 36 hours left gives 1, and an expiry 36 hours ago
        // gives -1.
        return ts.Days;
      }
    }

    public bool IsInfinite { get { return (ExpiresOn == DateTime.MaxValue); } }

    public override string ToString()
    {
      if (IsInfinite)
        return string.Format("{0}: Unlimited time", Name);
      else
        return string.Format("{0}: Expires at {1} {2}", Name,ExpiresOn.ToShortDateString(), ExpiresOn.ToShortTimeString());
    }
  }
}
