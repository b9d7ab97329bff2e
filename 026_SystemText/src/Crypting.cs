/*
 * Turns text into a five-digit numeric prefix followed by hexadecimal pairs. Each pair is the XOR
 * of one code page 1252 byte of the text with a byte of the fixed key, and Decode reverses this.
 * The last two digits of the prefix set the starting key offset. Encode writes that prefix into
 * its output and Decode reads it back, so they use the same offset. The prefix is either supplied
 * or built by GenerateValstr from GenerateNumber. CreateCheckSum stands apart and sums character
 * codes.
 */
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace System.Text;

public sealed class Crypting
{
    private const string key = "HZUIMNEWQGUNFDJPOYADNGTCFOIZAFGJHQMPYWNOXEBICRVUCTMLASKJFDHFOFPMTFKRAENTJGAMZUCXYLLENTSIBEILQNTCWTPPRSJAFVBOQHJGDVZUFDA";

    /// <summary>
    /// All members are static, and the private constructor keeps the class from being instantiated.
    /// </summary>
    private Crypting() { }

    /// <summary>
    /// A random prefix is drawn on each call, so encoding the same text twice usually gives
    /// different output, yet both results decode to the same text.
    /// </summary>
    public static string Encode(string text)
    {
        if (text is null || string.IsNullOrEmpty(text))
        {
            return "";
        }

        string valstr = GenerateValstr();
        return Encode(text, valstr);
    }

    /// <summary>
    /// Any all-zero group in valstr is replaced by a random nonzero one, so "00345" may become for
    /// example "47345". Only the last two digits affect the XOR, but the returned prefix keeps
    /// every group.
    /// </summary>
    public static string Encode(string text, string valstr)
    {
        string result = "";
        Encoding encoding = Encoding.GetEncoding(1252);

        if (text is null || string.IsNullOrEmpty(text))
        {
            return "";
        }

        if (valstr is null || string.IsNullOrEmpty(valstr))
        {
            throw new ArgumentException("String darf nicht leer sein!", nameof(valstr));
        }

        if (valstr.Length > 5 || valstr.Length < 5)
        {
            throw new ArgumentException("Der String muss genau 5 Ziffern lang sein!", nameof(valstr));
        }

        if (Versioned.IsNumeric(valstr) == false)
        {
            throw new ArgumentException("Es dürfen nur Zahlen im String enthalten sein!", nameof(valstr));
        }

        byte[] keyBytes = encoding.GetBytes(key);
        int keyLen = keyBytes.Length;
        // Trailing whitespace is trimmed here, so Decode gives back the text without it.
        string trimmedText = text.TrimEnd();
        byte[] dataBytes = encoding.GetBytes(trimmedText);
        if (Conversions.ToInteger(valstr.Substring(0, 2)) <= 0)
        {
            valstr = GenerateNumber(99).ToString("00", CultureInfo.InvariantCulture) + valstr.Substring(2);
        }

        if (Conversions.ToInteger(valstr.Substring(2, 1)) <= 0)
        {
            int zahl5 = GenerateNumber(9);
            valstr = valstr.Substring(0, 2) + zahl5.ToString(CultureInfo.InvariantCulture) + valstr.Substring(3);
        }

        if (Conversions.ToInteger(valstr.Substring(3)) <= 0)
        {
            int zahl6 = GenerateNumber(99);
            valstr = valstr.Substring(0, 3) + zahl6.ToString("00", CultureInfo.InvariantCulture);
        }

        // Example: valstr "12345" gives keyIndex 45, so the first byte is XORed with keyBytes[45 %
        // keyLen]. Each following byte uses the next key byte, wrapping at the key's end.
        int keyIndex = 0;
        string numericPart = valstr.Substring(3);

        if (Versioned.IsNumeric(numericPart))
        {
            keyIndex = Conversions.ToInteger(numericPart) % 100;
        }
        else
        {
            throw new InvalidOperationException("Fehler beim analysieren des \"valstr\"!");
        }

        result = valstr;
        int pos = keyIndex % 100;

        for (int i = 0, loopTo = dataBytes.Length - 1; i <= loopTo; i++)
        {
            // "X" prints a single digit for values below 16, so PadLeft keeps every byte two
            // characters wide; 0x41 XOR 0x4E = 0x0F becomes "0F".
            string hex = MyXor(dataBytes[i], keyBytes[pos % keyLen]).ToString("X", CultureInfo.InvariantCulture).PadLeft(2, '0');

            result += hex;
            pos += 1;
        }

        return result;
    }

    /// <summary>
    /// Expects the layout Encode produces; text shorter than five characters makes Substring throw.
    /// </summary>
    public static string Decode(string text)
    {
        int newLen = 0;

        string result = "";
        Encoding encoding = Encoding.GetEncoding(1252);

        if (text is null || string.IsNullOrEmpty(text))
        {
            return "";
        }

        string valstr = text.Substring(0, 5);

        if (Versioned.IsNumeric(valstr) == false)
        {
            throw new InvalidOperationException("Der \"valstr\" besteht nicht aus Zahlen!");
        }

        string dataHex = text.Substring(5).TrimEnd();
        int len = dataHex.Length;
        
        // An odd trailing character is dropped, since only full pairs form bytes.
        if (len % 2 != 0)
        {
            dataHex = dataHex.Substring(0, dataHex.Length - 1);
            len = dataHex.Length;
        }

        byte[] keyBytes = encoding.GetBytes(key);
        int keyLen = keyBytes.Length;
        string numericPart;
        int keyIndex = 0;
        numericPart = valstr.Substring(3);
        if (Versioned.IsNumeric(numericPart))
        {
            keyIndex = Conversions.ToInteger(numericPart) % 100;
        }
        else
        {
            throw new InvalidOperationException("Fehler beim analysieren des \"valstr\"!");
        }

        byte[] resultBytes = new byte[0];
        int pos = keyIndex;
        string hex = "";

        for (int i = 0, loopTo = len - 1; i <= loopTo; i += 2)
        {
            try
            {
                hex = dataHex.Substring(i, 2);
                // The array grows by one element per pair and keeps the bytes decoded so far.
                resultBytes = (byte[])Utils.CopyArray(resultBytes, new byte[newLen + 1]);
                resultBytes[newLen] = (byte)(255L & MyXor(Convert.ToUInt32(hex, 16), keyBytes[pos % keyLen]));

                newLen += 1;
                pos += 1;
            }
            catch (Exception ex)
            {
                // Any failure, such as a pair that is not hexadecimal, is rethrown with that pair
                // named in the message.
                throw new InvalidOperationException("Fehler beim decodieren der Zeichenfolge! Die Zeichen \"" + hex + "\" sind ungültig.", ex);
            }
        }

        result = encoding.GetString(resultBytes);
        return result;
    }

    /// <summary>
    /// Computes bitwise XOR; applying it twice with the same key byte restores the original value,
    /// which is what lets Decode invert Encode.
    /// </summary>
    private static uint MyXor(uint x, uint y)
    {
        return x & ~y | ~x & y;
    }

    /// <summary>
    /// Always gives five digits in groups of two, one and two, with no group equal to zero.
    /// </summary>
    private static string GenerateValstr()
    {
        int zahl1 = GenerateNumber(99);
        int zahl2 = GenerateNumber(9);
        int zahl3 = GenerateNumber(99);
        return zahl1.ToString("00", CultureInfo.InvariantCulture) + zahl2.ToString(CultureInfo.InvariantCulture) + zahl3.ToString("00", CultureInfo.InvariantCulture);
    }

    /// <summary>
    /// Random.Next(maxValue) yields 0 to maxValue - 1, and zeros are redrawn, so the result lies in
    /// 1 to maxValue - 1. For 99 that is 1 to 98, which the "00" format writes as two digits.
    /// </summary>
    private static int GenerateNumber(int maxValue)
    {
        var r = new Random();
        int result = r.Next(maxValue);

        while (result == 0)
        {
            result = r.Next(maxValue);
        }

        return result;
    }

    /// <summary>
    /// Sums the codes from Strings.Asc and pads the total to eight digits; "AB" gives 65 + 66 =
    /// 131, returned as "00000131". Null or whitespace-only text throws.
    /// </summary>
    public static string CreateCheckSum(string text)
    {
        if (text is null || string.IsNullOrWhiteSpace(text))
        {
            throw new ArgumentException("Es wurde kein Text angegeben!", nameof(text));
        }

        char[] chars = text.ToCharArray();
        long erg = 0L;
        for (int i = 0, loopTo = chars.Length - 1; i <= loopTo; i++)
            erg += Strings.Asc(chars[i]);
        return string.Format(CultureInfo.InvariantCulture, "{0:00000000}", erg);
    }
}
