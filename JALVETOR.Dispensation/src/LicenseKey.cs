/*
 * Wraps a COM key generator that turns a salt, user number, user name, application code and one
 * product's code and version into a registration code, or reads those fields back from a code.
 * Range checks in the property setters apply in both directions, so a decoded key with
 * out-of-range values throws LicenseException. A key built from a code keeps that exact code as
 * its encoded form, and COM exceptions are rethrown as LicenseException.
 */
using System;
using System.Collections;
using JALVETOR.Mystique;
using CodecX;

namespace JALVETOR.Dispensation
{
  /**
   * @brief Decodes or Encodes license keys. */
  public class LicenseKey
  {
    private IKeyGen pKeyGen = null;
    private string pSalt = "SALT_PLACEHOLDER";
    private int pUserNumber = 0;
    private string pUserName = null;
    private int pAppCode = 0;
    private ArrayList pProductList = new ArrayList();
    private string pKeyCode = null;

    public LicenseKey(string salt)
    {
      pKeyGen = new CodecX.KeyGenClass();
      pSalt = salt;
    }
    /* Licenses can be created from additional keys in the
     * key lists (from databases or other machines) */

    public LicenseKey(string salt, string code) : this(salt)
    {
      Decode(code);
    }
    public LicenseKey(string salt, string username, int usernumber, int appCode, Product product) : this(salt)
    {
      try
      {
        // The name passes through the generator's own encoding before UserName stores and
        // truncates it.
        username = pKeyGen.EncodeUserName(username);
      }
      catch (System.Runtime.InteropServices.COMException cex)
      {
        throw new LicenseException(cex.Message, cex);
      }
      
      UserName = username;
      UserNumber = usernumber;
      AppCode = appCode;
      ProductList.Add(product);
    }

    ~LicenseKey()
    {
      // Releases the COM generator when the key is finalized, provided it is a COM object.
      if (pKeyGen != null && System.Runtime.InteropServices.Marshal.IsComObject(pKeyGen))
      {
        System.Runtime.InteropServices.Marshal.ReleaseComObject(pKeyGen);
        pKeyGen = null;
      }
    }

    public string Salt
    {
      set { pSalt = value; }
      get { return pSalt; }
    }
    public int UserNumber
    {
      set {
        if (value < 0)
          throw new LicenseException("User number must be positive.");
        // 4194303 is 2^22 - 1, the largest value that fits in 22 bits.
        if (value > 4194303)
          throw new LicenseException("User number must be < 4,194,304 (22-bits).");
        pUserNumber = value;
      }
      get { return pUserNumber; }
    }

    public string UserName
    {
      set {
        // Names longer than 63 characters are cut to their first 63.
        if (value.Length>63) pUserName = value.Substring(0,63);
        else                 pUserName = value;
      }
      get { return pUserName; }
    }
    public int AppCode
    {
      set {
        if (value < 0)
          throw new LicenseException("Application code must be positive.");
        if (value > 65535)
          throw new LicenseException("Application code must be < 65,535 (16-bit).");
        pAppCode = value;
      }
      get { return pAppCode; }
    }
    public ArrayList ProductList { get { return pProductList; } }

    public string Encoded
    {
      // You cannot call code generation again on a code that was decoded.
      get
      {
        // A decoded key, or one already generated, returns the stored code without calling the
        // generator again.
        if (pKeyCode != null)
          return pKeyCode;

        try 
        {
          // Only the first product in ProductList is encoded, so a key built with no product
          // throws when the list is indexed.
          pKeyCode = pKeyGen.GenerateKey
            (Salt, UserNumber, UserName, AppCode,
             ((Product)ProductList[0]).Code, 
             ((Product)ProductList[0]).Version);
        }
        catch(System.Runtime.InteropServices.COMException cex)
        {
          throw new LicenseException(cex.Message, cex);
        }

        return pKeyCode;
      }
    }

    private void Decode(string code)
    {
      pKeyCode = code;
      ProductList.Clear();

      int appCode = 0, userNumber = 0, productCode = 0, productVersion = 0;
      string userName = null;

      try 
      {
        pKeyGen.DecodeKey(code, Salt, ref userNumber, ref userName, ref appCode, ref productCode, ref productVersion);
      }
      catch(Exception ex)
      {
        throw new LicenseException(ex.Message, ex);
      }

      // A decode that yields no user name means the code could not be read.
      if (userName == null)
        throw new LicenseException("Unable to decipher the registration code \"" + code + "\".");

      AppCode = appCode;
      UserNumber = userNumber;
      UserName = userName;
      // The product name is not part of the code, so it is left empty, and Licenses matches by
      // code and version instead.
      ProductList.Add(new Product("",productCode, productVersion));
    }

    public bool CompareUserName(string userName)
    {
      bool result = false;

      try
      {
        result = pKeyGen.CompareNames(userName, UserName);
      }
      catch (System.Runtime.InteropServices.COMException cex)
      {
        throw new LicenseException(cex.Message, cex);
      }

      return result;
    }
  }
}
