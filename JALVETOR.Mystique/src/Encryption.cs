using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace JALVETOR.Mystique
{
  /// <summary>
  /// Text encryption with a key made from a salt (AES, the key derived with PBKDF2), and stable
  /// scrambled names for registry keys and values.
  /// </summary>
  public class Encryption
  {
    private Encryption() {}

    private static readonly byte[] KeySalt = Encoding.ASCII.GetBytes("JALVETOR.Mystique");

    private static Aes CreateAes(string salt)
    {
      Aes aes = Aes.Create();
      using (Rfc2898DeriveBytes kdf = new Rfc2898DeriveBytes(salt, KeySalt, 1000))
        aes.Key = kdf.GetBytes(32);
      return aes;
    }

    /// <summary>
    /// Base64 of a fresh IV followed by the encrypted UTF-8 text.
    /// </summary>
    public static string EncryptText(string text, string salt)
    {
      using (Aes aes = CreateAes(salt))
      {
        aes.GenerateIV();
        byte[] plain = Encoding.UTF8.GetBytes(text);
        MemoryStream ms = new MemoryStream();
        ms.Write(aes.IV, 0, aes.IV.Length);
        using (ICryptoTransform enc = aes.CreateEncryptor())
        {
          byte[] cipher = enc.TransformFinalBlock(plain, 0, plain.Length);
          ms.Write(cipher, 0, cipher.Length);
        }
        return Convert.ToBase64String(ms.ToArray());
      }
    }

    /// <summary>
    /// Undoes EncryptText made with the same salt. Another salt throws CryptographicException or
    /// gives other text.
    /// </summary>
    public static string DecryptText(string text, string salt)
    {
      byte[] data = Convert.FromBase64String(text);
      using (Aes aes = CreateAes(salt))
      {
        byte[] iv = new byte[aes.BlockSize / 8];
        Array.Copy(data, iv, iv.Length);
        aes.IV = iv;
        using (ICryptoTransform dec = aes.CreateDecryptor())
          return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, iv.Length, data.Length - iv.Length));
      }
    }

    /// <summary>
    /// The same text and salt always give the same 40 hex digits.
    /// </summary>
    public static string Scramble(string text, string salt)
    {
      using (HMACSHA1 hmac = new HMACSHA1(Encoding.UTF8.GetBytes(salt)))
      {
        StringBuilder sb = new StringBuilder();
        foreach (byte b in hmac.ComputeHash(Encoding.UTF8.GetBytes(text)))
          sb.Append(b.ToString("X2"));
        return sb.ToString();
      }
    }
  }
}
