using System;

namespace JALVETOR.Mystique
{
  /// <summary>
  /// Turns a Bitstream into Base64 text and back. The first byte holds the number of padding bits
  /// in the last byte, so the exact bit count comes back.
  /// </summary>
  public class Base64
  {
    private Base64() {}

    public static string Encode(Bitstream stream)
    {
      byte[] bits = stream.ToBytes();
      byte[] data = new byte[bits.Length + 1];
      data[0] = (byte) (bits.Length * 8 - stream.NumBits);
      Array.Copy(bits, 0, data, 1, bits.Length);
      return Convert.ToBase64String(data);
    }

    public static Bitstream Decode(string text)
    {
      byte[] data = Convert.FromBase64String(text);
      byte[] bits = new byte[data.Length - 1];
      Array.Copy(data, 1, bits, 0, bits.Length);
      return new Bitstream(bits, bits.Length * 8 - data[0]);
    }
  }
}
