using System;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  /// <summary>
  /// What every feature of a product offers Licenses: its rule for a purchase, its stored form and
  /// its validity.
  /// </summary>
  public interface IFeature
  {
    string Type { get; }
    string Name { get; set; }
    void Purchase(IFeature newFeature);
    IFeature Clone();
    void Encode(Bitstream stream);
    void Decode(Bitstream stream);
    bool IsValid { get; }
    void Activate();
    void Start();
    void Stop();
    object Value { get; }
  }
}
