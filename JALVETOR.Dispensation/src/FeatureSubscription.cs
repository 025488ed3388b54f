/*
 * Grants a feature for a number of days counted from its first activation, with a length of -1
 * meaning unlimited. Until Activate stamps the start time, the subscription reports zero days
 * remaining and is invalid, while ExpiresOn shows no expiry. Purchases add days. The owning
 * Licenses is told to save whenever the length or start time is assigned, so even the days-taking
 * constructor and Clone write to the registry.
 */
using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /*
   * Subscription: consumed by the passing of time (1 year, etc.)  */

  public class FeatureSubscription : IFeature
  {
    public static int Infinite = -1;

    public FeatureSubscription(Licenses lic)
    {
      pParent = lic;
    }
    public FeatureSubscription(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }
    public FeatureSubscription(Licenses lic, string name, int days) : this(lic,name)
    {
      Length = days;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;
    private DateTime pStarted = DateTime.MinValue;
    private int pLength = 0;

    public string Type { get { return "Subscription"; } }

    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public void Purchase(IFeature newFeature)
    {
      FeatureSubscription nf = newFeature as FeatureSubscription;
      Length += nf.Length;
      pParent.SaveInstalledFeatures();
    }

    public IFeature Clone()
    {
      return new FeatureSubscription(pParent,Name, Length);
    }

    public void Encode(Bitstream stream)
    {
      stream.Add(Name);
      stream.Add(Length, 32);
      stream.Add(pStarted.ToShortDateString());
      stream.Add(pStarted.ToShortTimeString());
    }

    public void Decode(Bitstream stream)
    {
      pName = stream.ReadText();
      // Assigns the field rather than Length, so decoding does not save the list of features while
      // it is still being read.
      pLength = stream.ReadBits(32);
      string ds = stream.ReadText();
      string ts = stream.ReadText();
      // An unstarted subscription was written as DateTime.MinValue at midnight and parses back to
      // MinValue, which keeps it unstarted.
      pStarted = DateTime.Parse(ds + " " + ts);
    }

    public bool IsValid
    {
      get { return (IsInfinite || (RemainingDays>0)); }
    }

    public void Activate()
    {
      if (pStarted==DateTime.MinValue)
      {
        pStarted = DateTime.Now;
        pParent.SaveInstalledFeatures();
      }
    }

    public DateTime ActivationDateTime
    {
      set { pStarted = value; pParent.SaveInstalledFeatures(); }
      get { return pStarted; }
    }

    public void Start() {}
    public void Stop()  {}

    #endregion

    public object Value { get { return RemainingDays; } }

    public DateTime ExpiresOn
    {
      get {
        if ((IsInfinite) || (pStarted==DateTime.MinValue))
          return DateTime.MaxValue;

        return pStarted.AddDays(Length);
      }
    }

    public int Length
    {
      set { pLength = value; pParent.SaveInstalledFeatures(); }
      get { return pLength; }
    }

    public int RemainingDays
    {
      get {
        if (IsInfinite)
          return Infinite;

        if (pStarted==DateTime.MinValue)
          return 0;

        TimeSpan ts = ExpiresOn - DateTime.Now;
        if ((ts.Days+1) < 0)
          return 0;

        // Counts the current partial day: 30 days activated 10.5 days ago leaves 19.5 days, so
        // Days is 19 and the result is 20. More than a day past expiry the sum goes negative and
        // is clamped to 0.
        return ts.Days+1;
      }
    }

    public bool IsInfinite { get { return (Length == Infinite); } }

    public override string ToString()
    {
      if (IsInfinite)
        return string.Format("{0}: Unlimited time", Name);

      if (pStarted==DateTime.MinValue)
        return string.Format("{0}: Subscription not started", Name);

      return string.Format("{0}: {1} days remaining", Name, RemainingDays);
    }
  }
}
