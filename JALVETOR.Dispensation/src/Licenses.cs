/*
 * Holds an application's license state in a per-application registry key under HKEY_LOCAL_MACHINE,
 * loading user info, applied key codes, purchased products and installed features when
 * constructed. Value names are scrambled and most values are encrypted with the application salt.
 * Purchase validates a LicenseKey, merges each product's features into the installed list by name,
 * records the product and key, and saves everything. Features save themselves back through
 * SaveInstalledFeatures as they change. The default product, once assigned, fills in missing
 * features and limits which features are saved.
 */
using System;
using System.Collections;
using Microsoft.Win32;
using JALVETOR.Mystique;

namespace JALVETOR.Dispensation
{
  public class Licenses
  {
    private RegistryKey pKey = null;
    private string pKeyPath = null;

    private int pAppCode = 0;
    private string pAppName = null;
    private string pAppSalt = null;
    private string pAppKey = null;
    private string pUserName = null;
    private int pUserNumber = 0;

    private Product pDefaultProduct = null;
    private ArrayList pProductsAvailable = new ArrayList();
    private ArrayList pProductHistory = new ArrayList();
    private ArrayList pKeyHistory = new ArrayList();
    private FeatureList pFeatures = new FeatureList();

    public Licenses(int appCode, string appName, string appKey, string appSalt)
    {
      pAppCode = appCode;
      pAppName = appName;
      pAppKey = appKey;
      pAppSalt = appSalt;

      // The subkey name is the app key scrambled with the salt, so each application keeps its own
      // values.
      string path = Encryption.Scramble(pAppKey, pAppSalt);
      pKeyPath = @"Software\Sample Vendor\" + path;

      RegistryKey reRoot = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Sample Vendor");
      if (reRoot == null)
        reRoot = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Sample Vendor");
      reRoot.Close();

      // The key is opened writable, since every save writes to it, and is created if missing.
      pKey = Registry.LocalMachine.OpenSubKey(pKeyPath,true);
      if (pKey == null)
        pKey = Registry.LocalMachine.CreateSubKey(pKeyPath);

      LoadAll();
    }
    ~Licenses()
    {
      pKey.Close();
    }

    private void WriteKeyValue(string name, object value, bool encryptvalue)
    {
      if (encryptvalue)
        value = Encryption.EncryptText(value.ToString(), pAppSalt);
      // The value name is scrambled with the salt as well, so reads must scramble the same name to
      // find it.
      pKey.SetValue(Encryption.Scramble(name, pAppSalt), value); 
    }

    private object ReadKeyValue(string name, object defvalue, bool decryptvalue)
    {
      // A non-null result is decrypted when asked, and that includes a non-null default.
      object data = pKey.GetValue(Encryption.Scramble(name, pAppSalt), defvalue);
      if (data != null)
      {
        if (decryptvalue)
          data = Encryption.DecryptText(data.ToString(), pAppSalt);
      }
      return data;
    }

    private void DeleteKeyValue(string name)
    {
      // Passing false means a missing value is ignored rather than throwing.
      pKey.DeleteValue(Encryption.Scramble(name, pAppSalt), false);
    }

    /* Clear the installed features */

    public void Clear()
    {
      // Key and purchase history are kept, so a code applied before a reset is still refused
      // afterwards.
      DeleteKeyValue("UserName");
      DeleteKeyValue("UserNumber");
      DeleteKeyValue("Features");

      pUserName = null;
      pUserNumber = 0;

      Features.Clear();
      // Restoring defaults also saves everything, rewriting the feature value just deleted.
      SetDefaultFeatures();
    }

    /* Loading and Saving of Registry Data */
    protected void LoadAll()
    {
      LoadInstalledFeatures();
      LoadKeyHistory();
      LoadPurchaseHistory();
      LoadUserInfo();
    }
    public void SaveAll()
    {
      SaveInstalledFeatures();
      SaveKeyHistory();
      SavePurchaseHistory();
      SaveUserInfo();
    }

    private void SaveUserInfo()
    {
      // Nothing is written until a user name exists, so an unlicensed install stores no user
      // values.
      if (UserName != null)
      {
        WriteKeyValue("UserName",UserName, true);
        WriteKeyValue("UserNumber", UserNumber.ToString(), true);
      }
    }

    private void LoadUserInfo()
    {
      pUserName = (string) ReadKeyValue("UserName", null, true);
      string usernumber = (string) ReadKeyValue("UserNumber", null, true);
      if (usernumber != null)
        pUserNumber = int.Parse(usernumber);
    }

    protected void SaveKeyHistory()
    {
      if (KeyHistory.Count>0)
      {
        System.Text.StringBuilder sb = new System.Text.StringBuilder();
        foreach(string code in KeyHistory)
        {
          sb.AppendFormat(" {0}", code);
        }
        // An empty char array makes TrimStart remove whitespace, dropping the leading space: codes
        // AB and CD become "AB CD".
        WriteKeyValue("Keys", sb.ToString().TrimStart(new char[0]), false);
      }
    }
    protected void LoadKeyHistory()
    {
      string keysets = (string) ReadKeyValue("Keys", null, false);
      if (keysets == null)
        return;
      
      string[] codes = keysets.Split(' ');
      KeyHistory.Clear();
      foreach(string code in codes)
      {
        KeyHistory.Add(code);
      }
    }

    protected void SavePurchaseHistory()
    {
      if (ProductHistory.Count>0)
      {
        System.Text.StringBuilder sb = new System.Text.StringBuilder();
        foreach(Product p in ProductHistory)
        {
          sb.AppendFormat(" {0},{1},{2}", p.Code, p.Version, p.Name);
        }
        // Each entry is code, version and name separated by commas, with one space between
        // entries, for example "3,1,Pro 4,2,Lite".
        WriteKeyValue("Purchases", sb.ToString().TrimStart(new char[0]), true);
      }
    }

    protected void LoadPurchaseHistory()
    {
      string purchases = (string) ReadKeyValue("Purchases", null, true);
      if (purchases == null)
        return;

      // Entries are "code,version,name" as SavePurchaseHistory writes them; names may hold spaces.
      ProductHistory.Clear();
      // The lazy name group stops before the next " digits,digits," or at the end: "3,1,Pro
      // Edition 4,2,Lite" yields (3, 1, Pro Edition) and (4, 2, Lite).
      foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(
                 purchases, @"(\d+),(\d+),(.*?)(?= \d+,\d+,|$)"))
      {
        int code = int.Parse(m.Groups[1].Value), version = int.Parse(m.Groups[2].Value);
        // A product still offered is reused so its features stay attached. Otherwise a bare
        // product is rebuilt from the stored name.
        Product product = FindProduct(code, version);
        if (product == null)
          product = new Product(m.Groups[3].Value, code, version);
        ProductHistory.Add(product);
      }
    }

    internal void SaveInstalledFeatures()
    {
      string data = EncodeFeatures();
      // An empty feature list produces null, leaving the stored value as it was.
      if (data != null)
        WriteKeyValue("Features", data, false);
    }

    protected void LoadInstalledFeatures()
    {
      string data = (string) ReadKeyValue("Features", null, false);
      DecodeFeatures(data);
    }

    protected string EncodeFeatures()
    {
      if (Features.Count==0)
        return null;

      Bitstream bs = new Bitstream();

      // start
      foreach(IFeature f in Features)
      {
        // With a default product set, features it does not list by both name and type are left out
        // of the stored data.
        if (FeatureExists(f))
        {
          // Each record is a 4-bit 7 marker, the type text and the feature's own fields. A 4-bit
          // 15 closes the stream, which is then Base64-encoded and encrypted.
          bs.Add(7, 4);
          bs.Add(f.Type);
          f.Encode(bs);
        }
      }

      // end
      bs.Add(15, 4);

      return Encryption.EncryptText(Base64.Encode(bs),pAppSalt);
    }

    /// <summary>
    /// Returns a blank instance of the named type, which Decode or Purchase then fills. An unknown
    /// type throws LicenseException.
    /// </summary>
    protected IFeature CreateFeature(string type)
    {
      switch(type)
      {
        case "Switch":
          return new FeatureSwitch(this);

        case "Counter":
          return new FeatureCounter(this);

        case "Limit":
          return new FeatureLimit(this);

        case "Timer":
          return new FeatureTimer(this);

        case "Subscription":
          return new FeatureSubscription(this);

        case "Expiration":
          return new FeatureExpiration(this);

        case "Command":
          return new FeatureCommand(this);

        default:
          throw new LicenseException("Unrecognized feature type.");
      }
    }

    protected void DecodeFeatures(string text)
    {
      if (text == null)
        return;

      if (text == "")
        return;

      Bitstream bs = Base64.Decode(Encryption.DecryptText(text,pAppSalt));

      // Reading stops at the 15 end marker or at the end of the bits, and any marker other than 7
      // throws.
      while(bs.Position < bs.NumBits)
      {
        int data = bs.ReadBits(4);
        if (data == 15)
          return;

        if (data != 7)
          throw new System.ApplicationException("Invalid feature start code.");

        string name = bs.ReadText();
        IFeature f = CreateFeature(name);
        f.Decode(bs);
        Features.Add(f);
      }
    }

    /// <summary>
    /// Checks in order: the application code, that the code has not been applied before, that every
    /// product is offered, and that the name matches the key. Once the application is licensed, it
    /// also checks that the stored user name and number match. Each failure throws.
    /// </summary>
    private void ValidateLicenseKey(string username, LicenseKey key)
    {
      // Check the licensed application

      if (key.AppCode != AppCode)
        throw new LicenseException("Application code mismatch.");

      // A registration code can only be applied once

      if (KeyHistory.Contains(key.Encoded))
        throw new LicenseException("This registration code has already been used.");

      // Check products licensed for

      foreach(Product p in key.ProductList)
      {
        Product p1 = FindProduct(p.Code, p.Version);
        if (p1 == null)
          throw new System.ApplicationException("Product code and/or version not recognized.");
      }

      // Make sure the username supplied matches the key 

      if (key.CompareUserName(username) == false)
        throw new LicenseException("User name provided is incorrect for this registration code.");

      // Check purchase history

      if (UserName == null)
        return;

      // This point is reached only when a user name is already stored, so these checks apply only
      // to keys after the first.
      if (key.CompareUserName(UserName) == false)
        throw new LicenseException("This application has already been licensed to a different user name.");

      if (key.UserNumber != UserNumber)
        throw new LicenseException("This application has already been licensed to a different user number.");
    }

    public void Purchase(string username, LicenseKey key)
    {
      try
      {
        ValidateLicenseKey(username,key);

        // The first successful purchase fixes the user name for later checks.
        if (UserName == null)
          pUserName = username;

        foreach(Product p in key.ProductList)
        {
          Product p1 = FindProduct(p.Code, p.Version);
          if (p1 == null)
            throw new System.ApplicationException("Product code and/or version not recognized.");

          // FindProduct yields the offered instance, whose Features carry the amounts to merge.
          ApplyProductPurchase(p1);
          ProductHistory.Add(p1);
        }

        pUserNumber = key.UserNumber;

        // The code is recorded only after all products apply, so a purchase that throws earlier
        // leaves the code usable again.
        KeyHistory.Add(key.Encoded);
        SaveAll();
      }
      catch(LicenseException e)
      {
        throw e;
      }
    }

    public void Purchase(string username, string keycode)
    {
      // The key is decoded with the application salt, and an unreadable code throws before
      // validation.
      Purchase(username, new LicenseKey(pAppSalt, keycode));
    }

    private void ApplyProductPurchase(Product product)
    {
      foreach(IFeature f in product.Features)
      {
        // Features merge by name: an installed one applies its own purchase rule, such as adding
        // counts or keeping the later date.
        IFeature f1 = Features[f.Name];
        if (f1 != null)
        {
          f1.Purchase(f);
        }
        else
        {
          // A fresh instance starts at zero or empty, so Purchase applies the full amount: a new
          // Limit of 0 receiving 5 becomes 5.
          f1 = CreateFeature(f.Type); // select a new instance, not clone
          f1.Name = f.Name;
          f1.Purchase(f);
          Features.Add(f1);
        }
      }
    }

    private Product FindProduct(int productCode, int productVersion)
    {
      foreach(Product pb in ProductsAvailable)
      {
        if ((pb.Code == productCode) && (pb.Version == productVersion))
          return pb;
      }
      return null;
    }

    private bool FeatureExists(IFeature feature)
    {
      if (DefaultProduct == null)
        return true;

      foreach(IFeature f in DefaultProduct)
      {
        if ((f.Name == feature.Name) && (f.Type == feature.Type))
          return true;
      }
      return false;
    }

    public int AppCode { get { return pAppCode; } }
    public string AppName { get { return pAppName; } }
    public string AppSalt { get { return pAppSalt; } }
    protected string AppKey { get { return pAppKey; } }
    public string UserName { get { return pUserName; } }
    public int UserNumber { get { return pUserNumber; } }

    /* defaults are assigned features that are marked as available
     * in the default product but are not purchased.  This allows for
     * switches and additions to be hidden from the customer without
     * changing the default product.  */

    private void SetDefaultFeatures()
    {
      foreach(IFeature f in DefaultProduct)
      {
        // Features already installed, whether loaded or purchased, keep their values. Only missing
        // names get a copy of the default.
        if (Features.Contains(f.Name) == false)
          Features.Add(f.Clone());
      }
      SaveAll();
    }

    protected Product DefaultProduct
    {
      // Assigning the default product immediately adds its missing features and saves all state.
      set { pDefaultProduct = value; SetDefaultFeatures();}
      get { return pDefaultProduct; }
    }


    protected ArrayList ProductsAvailable { get { return pProductsAvailable; } }
    public ArrayList ProductHistory { get { return pProductHistory; }}
    public ArrayList KeyHistory { get { return pKeyHistory; } }
    public FeatureList Features { get { return pFeatures; } }

    public bool Is(string featurename)
    {
      // A name not in Features returns null here, so callers must ask only for installed features.
      return Features[featurename].IsValid;
    }
    public bool IsLicensed(string featurename)
    {
      return Features[featurename].IsValid;
    }
    public bool IsExpired(string featurename)
    {
      return (!Features[featurename].IsValid);
    }
    public int GetInt(string featurename)
    {
      // The cast unboxes Value, so it works only for features whose Value is an int: counters,
      // limits, timers, subscriptions and commands.
      return (int) Features[featurename].Value;
    }
  }
}
