// Stand-in for the COM key generator CodecX (IKeyGen, KeyGenClass), which can't be had here.
// Its own key format: user number (22 bits), app code (16), product code (8) and version (5),
// then the encoded user name, sealed with 32 bits of an HMAC keyed by the salt, written in
// Base32 in groups of five. A code made with another salt, mistyped, or written in any other way
// than GenerateKey writes it, decodes to no user name.
using System;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;

namespace CodecX
{
  public interface IKeyGen
  {
    string EncodeUserName(string userName);
    string GenerateKey(string salt, int userNumber, string userName, int appCode, int productCode, int productVersion);
    void DecodeKey(string code, string salt, ref int userNumber, ref string userName, ref int appCode, ref int productCode, ref int productVersion);
    bool CompareNames(string userName1, string userName2);
  }

  public class KeyGenClass : IKeyGen
  {
    private const string Alphabet = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789";

    /// <summary>
    /// Upper case, with runs of white space folded to one space.
    /// </summary>
    public string EncodeUserName(string userName)
    {
      if (userName == null)
        userName = "";
      string name = string.Join(" ", userName.ToUpperInvariant().Split((char[]) null, StringSplitOptions.RemoveEmptyEntries));
      if (name.Length == 0)
        throw new COMException("A user name is required.");
      return name;
    }

    public bool CompareNames(string userName1, string userName2)
    {
      return EncodeUserName(userName1) == EncodeUserName(userName2);
    }

    public string GenerateKey(string salt, int userNumber, string userName, int appCode, int productCode, int productVersion)
    {
      if (userNumber < 0 || userNumber > 0x3FFFFF || appCode < 0 || appCode > 0xFFFF ||
          productCode < 0 || productCode > 0xFF || productVersion < 0 || productVersion > 0x1F)
        throw new COMException("A key field is out of range.");
      byte[] name = Encoding.UTF8.GetBytes(EncodeUserName(userName));
      long fields = ((long) userNumber << 29) | ((long) appCode << 13) | ((long) productCode << 5) | (long) productVersion;
      byte[] data = new byte[7 + name.Length + 4];
      for (int i = 0; i < 7; i++)
        data[i] = (byte) (fields >> (8 * (6 - i)));
      Array.Copy(name, 0, data, 7, name.Length);
      Array.Copy(Seal(data, data.Length - 4, salt), 0, data, data.Length - 4, 4);

      StringBuilder sb = new StringBuilder();
      int buffer = 0, bits = 0;
      foreach (byte b in data)
      {
        buffer = (buffer << 8) | b;
        bits += 8;
        while (bits >= 5)
          Append(sb, Alphabet[(buffer >> (bits -= 5)) & 31]);
      }
      if (bits > 0)
        Append(sb, Alphabet[(buffer << (5 - bits)) & 31]);
      return sb.ToString();
    }

    public void DecodeKey(string code, string salt, ref int userNumber, ref string userName, ref int appCode, ref int productCode, ref int productVersion)
    {
      userName = null;
      byte[] raw = new byte[code.Length * 5 / 8];
      int buffer = 0, bits = 0, n = 0;
      foreach (char c in code)
      {
        if (c == '-')
          continue;
        int v = Alphabet.IndexOf(c);
        if (v < 0)
          return;
        buffer = (buffer << 5) | v;
        bits += 5;
        if (bits >= 8)
          raw[n++] = (byte) (buffer >> (bits -= 8));
      }
      if (n < 12)
        return;
      byte[] seal = Seal(raw, n - 4, salt);
      for (int i = 0; i < 4; i++)
        if (raw[n - 4 + i] != seal[i])
          return;

      long fields = 0;
      for (int i = 0; i < 7; i++)
        fields = (fields << 8) | raw[i];
      userNumber = (int) (fields >> 29) & 0x3FFFFF;
      appCode = (int) (fields >> 13) & 0xFFFF;
      productCode = (int) (fields >> 5) & 0xFF;
      productVersion = (int) fields & 0x1F;
      string name = Encoding.UTF8.GetString(raw, 7, n - 11);
      // Only the code exactly as written: dashes in their places, and no other padding bits.
      if (GenerateKey(salt, userNumber, name, appCode, productCode, productVersion) == code)
        userName = name;
    }

    private static void Append(StringBuilder sb, char c)
    {
      if (sb.Length % 6 == 5)
        sb.Append('-');
      sb.Append(c);
    }

    private static byte[] Seal(byte[] data, int count, string salt)
    {
      using (HMACSHA256 hmac = new HMACSHA256(Encoding.UTF8.GetBytes(salt)))
        return hmac.ComputeHash(data, 0, count);
    }
  }
}
