/*
 * Describes a purchasable product by code, version and name, together with the features it grants,
 * and enumerating it yields those features. Codes are limited to 0-255 and versions to 0-31. An
 * out-of-range value throws and leaves the previous one in place.
 */
using System;
using System.Collections;

namespace JALVETOR.Dispensation
{
  public class Product : IEnumerable
  {
    private int pCode = 0;
    private int pVersion = 0;
    private string pName = null;
    private FeatureList pFeatures = new FeatureList();

    public Product() {}
    public Product(string name)
    {
      Name = name;
    }
    public Product(string name, int code, int version)
    {
      Name = name;
      Code = code;
      Version = version;
    }

    public int Code
    {
      set { if ((value >= 0) && (value <= 255)) pCode = value;
            else throw new System.ApplicationException("A Product Code must be within the range of 0-255.");
          }
      get { return pCode; }
    }
    public int Version
    {
      set { if ((value >= 0) && (value <= 31))  pVersion = value;
            else throw new System.ApplicationException("A Product Version must be within the range of 0-31.");
          }
      get { return pVersion; }
    }
    public string Name
    {
      set { pName = value; }
      get { return pName; }
    }

    public FeatureList Features { get { return pFeatures; } }

    public IEnumerator GetEnumerator()
    {
      // This lets a product be used directly in foreach, as Licenses does with its default
      // product.
      return Features.GetEnumerator();
    }
  }
}
