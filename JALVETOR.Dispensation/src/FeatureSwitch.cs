using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{

  /* Switch: Found in the data as an ON/OFF field.  Cannot be consumed
   * Examples:  Can the user print the results of an analysis?
   *            Can the user perform a certain function (play God Save the Queen)
   *            User colours, Toggle a menu option on, etc.... */

  public class FeatureSwitch : IFeature
  {
    public FeatureSwitch(Licenses lic)
    {
      pParent = lic;
    }

    public FeatureSwitch(Licenses lic, string name) : this(lic)
    {
      pName = name;
    }

    public FeatureSwitch(Licenses lic, string name, bool val) : this(lic,name)
    {
      pSwitch = val;
    }

    #region "Implementation of IFeature"

    private Licenses pParent = null;
    private string pName = null;
    private bool pSwitch = false;

    public string Type { get { return "Switch"; } }

    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public void Purchase(IFeature newFeature)
    {
      FeatureSwitch nf = newFeature as FeatureSwitch;
      // A purchase can only turn a switch on, since ORing with false keeps the current state.
      // Nothing is saved here; Licenses.Purchase saves after all features are applied.
      Switch |= nf.Switch;
    }

    public IFeature Clone()
    {
      return new FeatureSwitch(pParent,Name, Switch);
    }

    public void Encode(Bitstream stream)
    {
      stream.Add(Name);
      // One bit: 1 is on, 0 is off.
      stream.Add(((Switch)?1:0),1);
    }

    public void Decode(Bitstream stream)
    {
      pName = stream.ReadText();
      // Only a read value of 1 turns the switch on.
      Switch = ((stream.ReadBits(1)==1)?true:false);
    }

    public bool IsValid { get { return (Switch); } }

    /* Switches are never "activated" because they're not counted
     * Starting the item (i.e. Printing) doesn't check the
     * validity of a switch.  */

    public void Activate() {}
    public void Start() {}
    public void Stop()  {}

    #endregion

    public object Value { get { return Switch; } }

    public bool Switch
    {
      set { pSwitch = value; }
      get { return pSwitch; }
    }
  }
}
