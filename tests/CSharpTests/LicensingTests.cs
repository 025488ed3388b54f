/*
 * Tests the licensing classes through TestLicenses, an application with a trial product and three
 * purchasable ones, kept in the registry under a scrambled key name. Each test makes its own key,
 * writes through one instance and checks a new instance on the same key, so results must come from
 * storage. MakeCode builds codes from a chosen user, number, product code, application code and
 * salt, so a test can make a good code or one that fails a single check. Storage, purchase,
 * refusal messages, per-feature rules, key limits and the registration dialog are covered.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using JALVETOR.Dispensation;
using JALVETOR.Mystique;
using Microsoft.Win32;
using Xunit;

namespace Tests
{
  /// <summary>
  /// A licensed application of the tests' own, built the way an application's Licenses subclass is.
  /// </summary>
  public class TestLicenses : Licenses
  {
    /// <summary>
    /// Application code and salt passed to the base class; MakeCode defaults to them so its codes
    /// fit this application.
    /// </summary>
    public const int Code = 0x5A17;
    public const string Salt = "licensing-tests-salt";
    /// <summary>
    /// The trial's support end; Full moves it a year later and Small a year earlier.
    /// </summary>
    public static readonly DateTime SupportEnds = new DateTime(2030, 6, 1, 12, 0, 0);

    public TestLicenses(string key) : base(Code, "LicTest", key, Salt)
    {
      // The product in force before any purchase, with one feature of each kind; its seven
      // features are the Features count the tests expect.
      Product trial = new Product("Default");
      trial.Features.Add(new FeatureSwitch(this, "Registered"));
      trial.Features.Add(new FeatureSubscription(this, "Trial", 30));
      trial.Features.Add(new FeatureCounter(this, "Prints", 3));
      trial.Features.Add(new FeatureCounter(this, "Exports", FeatureCounter.Infinite));
      trial.Features.Add(new FeatureLimit(this, "Charts", 5));
      trial.Features.Add(new FeatureTimer(this, "Minutes", 10));
      trial.Features.Add(new FeatureExpiration(this, "Support", SupportEnds));
      DefaultProduct = trial;

      // Purchasable products: Full is code 1, Small code 2 and Reset code 3, each version 1.
      Product full = new Product("Full Licence", 1, 1);
      full.Features.Add(new FeatureSwitch(this, "Registered", true));
      full.Features.Add(new FeatureSubscription(this, "Trial", 365));
      full.Features.Add(new FeatureCounter(this, "Prints", 10));
      full.Features.Add(new FeatureCounter(this, "Exports", 10));
      full.Features.Add(new FeatureLimit(this, "Charts", 8));
      full.Features.Add(new FeatureTimer(this, "Minutes", 60));
      full.Features.Add(new FeatureExpiration(this, "Support", SupportEnds.AddYears(1)));
      ProductsAvailable.Add(full);

      Product small = new Product("Small Pack", 2, 1);
      small.Features.Add(new FeatureLimit(this, "Charts", 2));
      small.Features.Add(new FeatureExpiration(this, "Support", SupportEnds.AddYears(-1)));
      ProductsAvailable.Add(small);

      // Buying this one puts the licence back to the default product, as EachFeatureKeepsItsRule
      // shows.
      Product reset = new Product("Reset", 3, 1);
      reset.Features.Add(new FeatureCommand(this, "Reset"));
      ProductsAvailable.Add(reset);
    }

    public static string Key() { return "LicTest-" + Guid.NewGuid().ToString("N"); }

    /// <summary>
    /// The product name is left empty; Purchase matches the code to ProductsAvailable, which is why
    /// history shows Full Licence.
    /// </summary>
    public static string MakeCode(string user, int number, int productCode, int appCode = Code, string salt = Salt)
    {
      return new LicenseKey(salt, user, number, appCode, new Product("", productCode, 1)).Encoded;
    }
  }

  public class LicensingTests
  {
    [Fact]
    public void LicencesAreKeptInTheRegistry()
    {
      string key = TestLicenses.Key();
      TestLicenses first = new TestLicenses(key);
      Assert.Equal(7, first.Features.Count);
      Assert.False(first.IsLicensed("Registered"));
      // The key name and the value names are both scrambled with the salt, so a value named
      // Features is absent.
      using (RegistryKey stored = Registry.LocalMachine.OpenSubKey(@"Software\Sample Vendor\" + Encryption.Scramble(key, TestLicenses.Salt)))
      {
        Assert.Contains(Encryption.Scramble("Features", TestLicenses.Salt), stored.GetValueNames());
        Assert.DoesNotContain("Features", stored.GetValueNames());
      }
      // Activating a counter uses one, so Prints drops from 3 to 2 and the next instance sees 2.
      first.Features["Prints"].Activate();

      TestLicenses second = new TestLicenses(key);
      Assert.Equal(7, second.Features.Count);
      Assert.Equal(2, second.GetInt("Prints"));
      Assert.Null(second.UserName);
      Assert.Empty(second.KeyHistory);
      Assert.Empty(second.ProductHistory);
    }

    [Fact]
    public void PurchasedCodeSwitchesFeaturesOnAndIsRemembered()
    {
      string key = TestLicenses.Key();
      TestLicenses lic = new TestLicenses(key);
      string code = TestLicenses.MakeCode("Ada Lovelace", 1815, 1);
      lic.Purchase("Ada Lovelace", code);

      TestLicenses again = new TestLicenses(key);
      Assert.True(again.Is("Registered"));
      Assert.Equal("Ada Lovelace", again.UserName);
      Assert.Equal(1815, again.UserNumber);
      Assert.Equal(new[] { code }, again.KeyHistory.Cast<string>());
      Assert.Equal("Full Licence", ((Product) again.ProductHistory[0]).Name);

      // A later purchase in a new instance keeps the earlier one in the history.
      again.Purchase("ada  lovelace", TestLicenses.MakeCode("Ada Lovelace", 1815, 2));
      TestLicenses third = new TestLicenses(key);
      // Both products stay in history in purchase order, codes 1 then 2.
      Assert.Equal(new[] { 1, 2 }, third.ProductHistory.Cast<Product>().Select(p => p.Code));
      Assert.Equal(2, third.KeyHistory.Count);
    }

    [Fact]
    public void RefusedCodesSayWhy()
    {
      TestLicenses lic = new TestLicenses(TestLicenses.Key());
      // Returns the message of the ApplicationException, or a subclass, that Purchase throws.
      string Refusal(string user, string code)
      {
        return Assert.ThrowsAny<ApplicationException>(() => lic.Purchase(user, code)).Message;
      }

      // Each code fails one check: wrong application code, unknown product 9, wrong user, a
      // changed character, a wrong salt.
      Assert.Equal("Application code mismatch.", Refusal("Ann", TestLicenses.MakeCode("Ann", 1, 1, appCode: 77)));
      Assert.Equal("Product code and/or version not recognized.", Refusal("Ann", TestLicenses.MakeCode("Ann", 1, 9)));
      Assert.Equal("User name provided is incorrect for this registration code.", Refusal("Bob", TestLicenses.MakeCode("Ann", 1, 1)));
      string good = TestLicenses.MakeCode("Ann", 1, 1);
      // The eighth character is switched between A and B, so the code no longer deciphers.
      Assert.StartsWith("Unable to decipher", Refusal("Ann", good.Substring(0, 7) + (good[7] == 'A' ? 'B' : 'A') + good.Substring(8)));
      Assert.StartsWith("Unable to decipher", Refusal("Ann", TestLicenses.MakeCode("Ann", 1, 1, salt: "another salt")));

      lic.Purchase("Ann", good);
      // A code can be used only once per licence.
      Assert.Equal("This registration code has already been used.", Refusal("Ann", good));
      // The same code in another spelling, or with its last character changed, is no code at all.
      const string alphabet = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789";
      // alphabet[index ^ 1] swaps the last character with its pair neighbour, for example A (0) to
      // B (1) or 2 (24) to 3 (25).
      foreach (string typed in new[] { good.ToLowerInvariant(), good.Replace("-", ""), good.Replace("-", " "),
                                       good.Substring(0, good.Length - 1) + alphabet[alphabet.IndexOf(good[good.Length - 1]) ^ 1] })
        Assert.StartsWith("Unable to decipher", Refusal("Ann", typed));
      // Once Ann is licensed, a code for another user name or number is refused even for a new
      // product.
      Assert.Equal("This application has already been licensed to a different user name.", Refusal("Bob", TestLicenses.MakeCode("Bob", 1, 2)));
      Assert.Equal("This application has already been licensed to a different user number.", Refusal("Ann", TestLicenses.MakeCode("Ann", 2, 2)));
      // An empty code throws exactly LicenseException, not some other type.
      Assert.IsType<LicenseException>(Assert.ThrowsAny<Exception>(() => lic.Purchase("Ann", "")));
    }

    [Fact]
    public void EachFeatureKeepsItsRule()
    {
      string key = TestLicenses.Key();
      TestLicenses lic = new TestLicenses(key);
      // A subscription reads 0 and expired until activated, then holds its 30 days.
      Assert.Equal(0, lic.GetInt("Trial"));
      Assert.True(lic.IsExpired("Trial"));
      lic.Features["Trial"].Activate();
      Assert.Equal(30, lic.GetInt("Trial"));
      lic.Features["Prints"].Activate();
      lic.Features["Exports"].Activate();
      Assert.Equal(FeatureCounter.Infinite, lic.GetInt("Exports"));

      lic.Purchase("Ann", TestLicenses.MakeCode("Ann", 7, 1));
      lic.Purchase("Ann", TestLicenses.MakeCode("Ann", 7, 2));

      TestLicenses back = new TestLicenses(key);
      Assert.True(back.Is("Registered"));
      // Full adds to the trial: Trial 30+365=395, Prints 2+10=12, Minutes 10+60=70; Charts becomes
      // 8 and Small's 2 leaves it there; Support keeps Full's later date over Small's earlier one.
      Assert.Equal(395, back.GetInt("Trial"));
      Assert.Equal(12, back.GetInt("Prints"));
      Assert.Equal(FeatureCounter.Infinite, back.GetInt("Exports"));
      Assert.Equal(8, back.GetInt("Charts"));
      Assert.Equal(70, back.GetInt("Minutes"));
      Assert.Equal(TestLicenses.SupportEnds.AddYears(1), ((FeatureExpiration) back.Features["Support"]).ExpiresOn);
      Assert.True(back.IsLicensed("Support"));

      back.Features["Prints"].Activate();
      // Each activation is stored at once: a fresh instance sees 12-1=11.
      Assert.Equal(11, new TestLicenses(key).GetInt("Prints"));

      // The Reset product clears the user and restores the default product's values.
      back.Purchase("Ann", TestLicenses.MakeCode("Ann", 7, 3));
      TestLicenses reset = new TestLicenses(key);
      Assert.Null(reset.UserName);
      Assert.False(reset.Is("Registered"));
      Assert.Equal(3, reset.GetInt("Prints"));
      Assert.Equal(5, reset.GetInt("Charts"));
    }

    [Fact]
    public void LicenseKeyDecodesWhatItMade()
    {
      // User number 4194303 (2^22 - 1) and app code 0xFFFF are the largest accepted, as the throws
      // below show; product 255, version 31 also round-trip.
      LicenseKey made = new LicenseKey(TestLicenses.Salt, "Grace Hopper", 4194303, 0xFFFF, new Product("", 255, 31));
      LicenseKey read = new LicenseKey(TestLicenses.Salt, made.Encoded);
      Assert.Equal(4194303, read.UserNumber);
      Assert.Equal(0xFFFF, read.AppCode);
      Assert.Equal(255, ((Product) read.ProductList[0]).Code);
      Assert.Equal(31, ((Product) read.ProductList[0]).Version);
      // User names compare without regard to case.
      Assert.True(read.CompareUserName("grace hopper"));
      Assert.False(read.CompareUserName("Grace Kelly"));

      Assert.Throws<LicenseException>(() => new LicenseKey(TestLicenses.Salt, "Ann", 4194304, 1, new Product("", 1, 1)));
      Assert.Throws<LicenseException>(() => new LicenseKey(TestLicenses.Salt, "Ann", 1, 65536, new Product("", 1, 1)));
    }

    [Fact]
    public void RegistrationDialogRefusesAMistypedCode()
    {
      TestLicenses lic = new TestLicenses(TestLicenses.Key());
      using (RegistrationDialog dlg = new RegistrationDialog(lic))
      {
        // An undecipherable code leaves the dialog open with the message shown, no result, and no
        // user licensed.
        dlg.Show();
        dlg.Controls.Find("textUserName", true)[0].Text = "Ann";
        dlg.Controls.Find("textCode", true)[0].Text = "ABCDE-FGHJK-LMNPQ";
        ((Button) dlg.Controls.Find("buttonRegister", true)[0]).PerformClick();
        Application.DoEvents();

        Assert.StartsWith("Unable to decipher the registration code", dlg.Controls.Find("labelMessage", true)[0].Text);
        Assert.True(dlg.Visible);
        Assert.Equal(DialogResult.None, dlg.DialogResult);
        Assert.Null(lic.UserName);
      }
    }
  }
}
