using System;
using System.Collections;
using System.Text;

namespace JALVETOR.Mystique
{
  /// <summary>
  /// A growing list of bits, written at the end and read from Position onwards. Values are stored
  /// most significant bit first.
  /// </summary>
  public class Bitstream
  {
    private BitArray pBits = new BitArray(0);
    private int pNumBits = 0;
    private int pPosition = 0;

    public Bitstream() {}

    public Bitstream(byte[] data, int numBits)
    {
      foreach (byte b in data)
        Add(b, 8);
      pNumBits = numBits;
    }

    public int NumBits { get { return pNumBits; } }

    public int Position { get { return pPosition; } }

    /// <summary>
    /// Adds the low 'bits' bits of value. With 32 bits every int, -1 included, reads back as it was.
    /// </summary>
    public void Add(int value, int bits)
    {
      if (pBits.Length < pNumBits + bits)
        pBits.Length = Math.Max(pNumBits + bits, pBits.Length * 2);
      for (int i = bits - 1; i >= 0; i--)
        pBits[pNumBits++] = ((value >> i) & 1) == 1;
    }

    /// <summary>
    /// The text as UTF-8, after a 16-bit count of its bytes. A null text is stored as empty.
    /// </summary>
    public void Add(string text)
    {
      if (text == null)
        text = "";
      byte[] data = Encoding.UTF8.GetBytes(text);
      Add(data.Length, 16);
      foreach (byte b in data)
        Add(b, 8);
    }

    public int ReadBits(int bits)
    {
      if (pPosition + bits > pNumBits)
        throw new ApplicationException("Read past the end of the bitstream.");
      int value = 0;
      for (int i = 0; i < bits; i++)
        value = (value << 1) | (pBits[pPosition++] ? 1 : 0);
      return value;
    }

    public string ReadText()
    {
      byte[] data = new byte[ReadBits(16)];
      for (int i = 0; i < data.Length; i++)
        data[i] = (byte) ReadBits(8);
      return Encoding.UTF8.GetString(data);
    }

    /// <summary>
    /// The bits packed into bytes, the last byte padded with zeros.
    /// </summary>
    public byte[] ToBytes()
    {
      byte[] data = new byte[(pNumBits + 7) / 8];
      for (int i = 0; i < pNumBits; i++)
        if (pBits[i])
          data[i / 8] |= (byte) (0x80 >> (i % 8));
      return data;
    }
  }
}
