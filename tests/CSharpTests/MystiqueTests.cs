/*
 * Checks that a Bitstream of mixed-width numbers and Unicode text survives Base64 encoding and
 * salted encryption, and that Scramble gives stable, salt-dependent uppercase hex.
 */
using System;
using System.Security.Cryptography;
using JALVETOR.Mystique;
using Xunit;

namespace Tests
{
  public class MystiqueTests
  {
    [Fact]
    public void FeatureListSurvivesEncodingAndEncryptionOnlyWithItsSalt()
    {
      Bitstream bs = new Bitstream();
      // Values must be read back in the order and widths they were added; -1 in 32 bits comes back
      // as -1.
      bs.Add(7, 4);
      bs.Add("Zähler ✓ 計数");
      bs.Add(-1, 32);
      bs.Add(1, 1);
      bs.Add(15, 4);

      string stored = Encryption.EncryptText(Base64.Encode(bs), "salt-one");
      Bitstream back = Base64.Decode(Encryption.DecryptText(stored, "salt-one"));

      Assert.Equal(bs.NumBits, back.NumBits);
      Assert.Equal(7, back.ReadBits(4));
      Assert.Equal("Zähler ✓ 計数", back.ReadText());
      Assert.Equal(-1, back.ReadBits(32));
      Assert.Equal(1, back.ReadBits(1));
      Assert.Equal(15, back.ReadBits(4));
      // Position reaching NumBits shows every bit was read, with none left over.
      Assert.Equal(back.NumBits, back.Position);

      // Another salt can't read it back: the decryption fails, or gives other text.
      string plain = Base64.Encode(bs), withOtherSalt = null;
      // A wrong salt may throw CryptographicException, leaving null, or decrypt to other text;
      // either way it differs.
      try { withOtherSalt = Encryption.DecryptText(stored, "salt-two"); }
      catch (CryptographicException) { }
      Assert.NotEqual(plain, withOtherSalt);

      Assert.Equal(Encryption.Scramble("Features", "salt-one"), Encryption.Scramble("Features", "salt-one"));
      Assert.NotEqual(Encryption.Scramble("Features", "salt-one"), Encryption.Scramble("Features", "salt-two"));
      Assert.Matches("^[0-9A-F]+$", Encryption.Scramble("Features", "salt-one"));
    }
  }
}
