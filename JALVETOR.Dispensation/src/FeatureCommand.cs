/*
 * Implements a feature that grants nothing by itself and acts only when purchased. A command named
 * "Reset" wipes the owning Licenses' user and feature data and restores its defaults. Any other
 * name is ignored. It stores no state of its own, is always valid and reports a value of zero.
 */
using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /*
   * Command: a non-consumable feature that doesn't provide access
   * by itself, but allows for entire products to be purchased. */
  public class FeatureCommand : IFeature
  {
    public FeatureCommand(Licenses lic)
    {
      pParent = lic;
    }

    public FeatureCommand(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;

    public string Type { get { return "Command"; } }

    public string Name
    {
      set { pName = value;}
      get { return pName; }
    }

    public virtual void Purchase(IFeature newFeature)
    {
      switch(Name)
      {
        case "Reset":
          pParent.Clear();
          break;
      }
    }

    public IFeature Clone()
    {
      // The clone shares the owner and name, and there is no other state to copy.
      return new FeatureCommand(pParent, Name);
    }

    public void Encode(Bitstream stream)
    {
    }

    public void Decode(Bitstream stream)
    {
    }

    public bool IsValid { get { return true; } }

    public void Activate() {}
    public void Start() {}
    public void Stop()  {}

    #endregion

    public object Value { get { return 0; } }
  }
}
