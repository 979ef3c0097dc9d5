using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;

namespace DorteRix.Common.DataConversion
{
  /// <summary>
  /// Storage types used by Convert, DataTypeToType and TypeToDataType. NotApplicable has no mapping
  /// in any of them.
  /// </summary>
  internal enum DataType
  {
    #region Enumeration members
    Boolean,
    Byte,
    ByteArray,
    Char,
    DateTime,
    Decimal,
    Double,
    Guid,
    Int16,
    Int32,
    Int64,
    Object,
    SByte,
    Single,
    String,
    UByte,
    UInt16,
    UInt32,
    UInt64,
    NotApplicable
    #endregion Enumeration members
  }

  internal enum DataFormat
  {
    /// <summary>
    /// Boolean value rendered as a tick-mark (special font glyph) or nothingness.
    /// </summary>
    TickMark,
    /// <summary>
    /// Boolean value rendered as a select-box (special font glyph).
    /// </summary>
    RadioButton,
    /// <summary>
    /// Floating point value rendered as a currency values, e.g. $24.99 USD, or whatever the current locale provides.
    /// </summary>
    Currency,
    /// <summary>
    /// DateTime value rendered in the format: YYYY-MM-DD per the current locale.
    /// </summary>
    DateShort,
    /// <summary>
    /// DateTime value rendered in a (long) verbose format per the current locale.
    /// </summary>
    DateLong,
    /// <summary>
    /// DateTime value rendered in short format per the current locale.
    /// </summary>
    DateTime,
    /// <summary>
    /// DateTime value rendered in long (as in verbose) format per the current locale.
    /// </summary>
    DateTimeLong,
    /// <summary>
    /// String formated as a hex string.
    /// </summary>
    HexString,
    /// <summary>
    /// String value guaranteed to contain only numeric digits and no other characters.
    /// </summary>
    NumericString,
    /// <summary>
    /// DateTime value rendered as a time string per the current locale.
    /// </summary>
    Time
  }

  internal class DataUtilities
  {
    // ****************** //
    #region Static methods

    /// <summary>
    /// Creates an Image object from an array of bytes.
    /// </summary>
    /// <param name="nBytes">An array containing the bytes that make up the visual content of an image.</param>
    /// <returns>An Image object representing the visual content of an image.</returns>
    /// <remarks>This method exists primarily to copy with BMP images imported from MS Access.</remarks>
    public static Image CreateImage(byte[] nBytes)
    {
      // A null array throws. An array with no recognised header and 78 bytes or fewer returns
      // null.
      bool hasHeader = false;
      Image img = null;

      //
      //	First determine if the array has a valid header.
      //
      if (nBytes.Length > 11)
      {
        // Each alternative tests fixed bytes at the start of an image header. The checks read up
        // to index 11, so arrays shorter than 12 bytes skip them and go to the fallback.
        hasHeader = ((nBytes[0] == 66 && nBytes[1] == 77) ||
                      (nBytes[0] == 71 && nBytes[1] == 73 && nBytes[2] == 70) ||
                      (nBytes[6] == 74 && nBytes[7] == 70 && nBytes[8] == 73 && nBytes[9] == 70 && nBytes[10] == 0 && (nBytes[11] == 0 || nBytes[11] == 1 || nBytes[11] == 2)) ||
                      (nBytes[1] == 80 && nBytes[2] == 78 && nBytes[3] == 71));
      }

      // The MemoryStream is not disposed, because GDI+ needs the stream open for the life of the
      // Image. Data that cannot be decoded throws ArgumentException to the caller.
      if (hasHeader)
      {
        //
        //	array appears to contain a valid header, so just convert straight away.
        //
        img = Image.FromStream(new MemoryStream(nBytes, 0, nBytes.Length));
      }
      else
      {
        //
        //	array does not appear to contain a valid header, so try data brute-force.
        //
        if (nBytes.Length > 78)
        {
          //
          //	D i r t y...  <- let's throw out the 78 byte header and try it again...
          //
          img = Image.FromStream(new MemoryStream(nBytes, 78, nBytes.Length - 78));
        }
      }

      return img;
    }

    /// <summary>
    /// Formats an object in the current format.
    /// </summary>
    /// <param name="nFormat">The format in which the object is to be formatted.</param>
    /// <param name="nObject">The object to be formatted.</param>
    /// <returns>The object formatted into its string representation, optionally using the
    /// given format and the locale settings of the current user.</returns>
    /// <exception cref="System.ApplicationException">This exception is thrown if an unexpected object
    /// or object type is presented for formatting. Generally this exception is thrown
    /// because the value presented for nObject isn't of an indicated type when
    /// DataFormat for nFormat expects it to have a certain type.</exception>
    public static string Format(DataFormat nFormat, object nObject)
    {
      // Stays empty for a false TickMark, so false renders as blank text.
      string rStr = string.Empty;

      switch (nFormat)
      {
        case DataFormat.TickMark:
          {
            // Each case casts nObject to the type its format expects. A wrong type throws
            // InvalidCastException, and null throws NullReferenceException.
            bool b = (bool)nObject;
            if (b)
            {
              rStr = "ü";		/* Characters: FEEF is a cross mark, FEFB is a square with a tick-mark. */
            }
          }
          break;

        case DataFormat.RadioButton:
          {
            bool b = (bool)nObject;
            if (b)
            {
              rStr = "¤";		/* Characters: FEEF is a cross mark, FEFB is a square with a tick-mark. */
            }
            else
            {
              rStr = "¢";		/* Characters: FEEF is a cross mark, FEFB is a square with a tick-mark. */
            }
          }
          break;

        case DataFormat.Currency:
          {
            // Only float, double and decimal are accepted; integers throw ApplicationException.
            // The text follows the currency pattern of the current culture.
            if (nObject is float)
            {
              float f = (float)nObject;
              rStr = f.ToString("C");
            }
            else if (nObject is double)
            {
              double d = (double)nObject;
              rStr = d.ToString("C");
            }
            else if (nObject is decimal)
            {
              decimal d = (decimal)nObject;
              rStr = d.ToString("C");
            }
            else
            {
              throw new ApplicationException(string.Format("Unable to format a {0} value as a currency.", nObject.GetType().Name));
            }
          }
          break;

        case DataFormat.DateShort:
          {
            DateTime dt = (DateTime)nObject;
            // Uses the short date pattern of the current culture, not a fixed layout.
            rStr = dt.ToShortDateString();
          }
          break;

        case DataFormat.DateLong:
          {
            DateTime dt = (DateTime)nObject;
            rStr = dt.ToLongDateString();
          }
          break;

        case DataFormat.DateTime:
          {
            DateTime dt = (DateTime)nObject;
            rStr = dt.ToShortDateString() + " " + ((DateTime)nObject).ToShortTimeString();
          }
          break;

        case DataFormat.DateTimeLong:
          {
            DateTime dt = (DateTime)nObject;
            rStr = dt.ToLongDateString() + " " + ((DateTime)nObject).ToShortTimeString();
          }
          break;

        case DataFormat.HexString:
          {
            // Byte arrays become upper-case hex with two characters per byte. Anything else falls
            // back to ToString.
            if (nObject is byte[])
            {
              rStr = BytesToHexString((byte[])nObject);
            }
            else
            {
              rStr = nObject.ToString();
            }
          }
          break;

        case DataFormat.NumericString:
          {
            rStr = nObject.ToString();
          }
          break;

        case DataFormat.Time:
          {
            rStr = ((DateTime)nObject).ToShortTimeString();
          }
          break;

        default:
          // A null nObject throws here and in the ToString cases above.
          rStr = nObject.ToString();
          break;
      }

      return rStr;
    }

    /// <summary>
    /// Converts an object from one representation to another implied by the value of nCType.
    /// </summary>
    /// <param name="nValue">The value to be converted.</param>
    /// <returns>True if the value was converted, false if not. If the value conversion fails
    /// a value of false is returned AND nConvertedVal is set to its original value.</returns>
    /// <help>ctlBaseDatabaseView class help, the StoreTypeToType member.</help>
    public static bool Convert(
    object nValue,
    DataType nType,
    out object nConvertedValue)
    {
      // A false result means the conversion threw or nType has no case. In both cases
      // nConvertedValue is null, not the input value.
      bool success = false;
      nConvertedValue = null;

      try
      {
        // Null, DBNull and any value whose ToString is empty count as blank and succeed with a
        // null result. For example, "" converted to Int32 gives true and null.
        if (nValue != DBNull.Value && nValue != null && nValue.ToString().Length > 0)
        {
          Type t = nValue.GetType();

          //
          // Cast it into the type specified by the property it is mapped to...
          //
          switch (nType)
          {
            case DataType.Boolean:
              nConvertedValue = System.Convert.ToBoolean(nValue);
              success = true;
              break;

            case DataType.Byte:
              nConvertedValue = System.Convert.ToByte(nValue);
              success = true;
              break;

            case DataType.ByteArray:
              if (nValue is byte[])
              {
                nConvertedValue = nValue;
                success = true;
              }
              else if (nValue is Image)
              {
                //
                //  Inefficient, but lets one use all of the convenience of .NET to guarantee w/ standard formatting.
                //
                Image img = nValue as Image;
                // Images are re-encoded as JPEG, so the bytes differ from the image's source
                // format.
                MemoryStream ms = new MemoryStream();
                img.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);

                nConvertedValue = ms.ToArray();
                success = true;
              }
              else if (nValue is string)
              {
                // Characters that are not hex count as 0 rather than causing a failure; see
                // HexStringToBytes.
                nConvertedValue = HexStringToBytes((string)nValue);
                success = true;
              }
            // Any other source type leaves success false with a null result.
            break;

            case DataType.Char:
              nConvertedValue = System.Convert.ToChar(nValue);
              success = true;
              break;

            case DataType.DateTime:
              nConvertedValue = System.Convert.ToDateTime(nValue);
              success = true;
              break;

            case DataType.Decimal:
              nConvertedValue = System.Convert.ToDecimal(nValue);
              success = true;
              break;

            case DataType.Double:
              nConvertedValue = System.Convert.ToDouble(nValue);
              success = true;
              break;

            case DataType.Guid:
              if (nValue is Guid)
              {
                nConvertedValue = (Guid)nValue;
              }
              else
              {
                // Strings go through GuidConverter. A string that cannot be parsed throws, and the
                // method returns false.
                GuidConverter gc = new GuidConverter();
                nConvertedValue = gc.ConvertFrom(nValue);
              }
              success = true;
              break;

            case DataType.Int16:
              nConvertedValue = System.Convert.ToInt16(nValue);
              success = true;
              break;

            case DataType.Int32:
              nConvertedValue = System.Convert.ToInt32(nValue);
              success = true;
              break;

            case DataType.Int64:
              nConvertedValue = System.Convert.ToInt64(nValue);
              success = true;
              break;

            case DataType.Object:
              nConvertedValue = nValue;
              success = true;
              break;

            case DataType.SByte:
              nConvertedValue = System.Convert.ToSByte(nValue);
              success = true;
              break;

            case DataType.Single:
              nConvertedValue = System.Convert.ToSingle(nValue);
              success = true;
              break;

            case DataType.String:
              nConvertedValue = System.Convert.ToString(nValue);
              success = true;
              break;

            case DataType.UByte:
              // UByte converts exactly like Byte.
              nConvertedValue = System.Convert.ToByte(nValue);
              success = true;
              break;

            case DataType.UInt16:
              nConvertedValue = System.Convert.ToUInt16(nValue);
              success = true;
              break;

            case DataType.UInt32:
              nConvertedValue = System.Convert.ToUInt32(nValue);
              success = true;
              break;

            case DataType.UInt64:
              nConvertedValue = System.Convert.ToUInt64(nValue);
              success = true;
              break;
          }	//switch (nType)
        }	//if (nValue != DBNull.Value && nValue != null)
        else
        {
          //
          // If DBNull, null or blank return a successful response with a now value.
          //
          success = true;
        }
      }
      catch
      {
        //
        // Drop the exception and return false, nConvertedVal not changed from its original value.
        //
      }

      return success;
    }

    /// <summary>
    /// Converts an enumerated type to a System.Type type object.
    /// <seealso cref="DataType"/>
    /// </summary>
    /// <param name="nDataType">The enumeration value to be converted.</param>
    /// <returns>The type that the given enumeration explicitly or implicitly represents.</returns>
    public static Type DataTypeToType(DataType nDataType)
    {
      // NotApplicable and any value not listed return null.
      Type t = null;

      switch (nDataType)
      {
        case DataType.Boolean: t = typeof(bool); break;
        case DataType.Byte: t = typeof(byte); break;
        case DataType.ByteArray: t = typeof(byte[]); break;
        case DataType.Char: t = typeof(char); break;
        case DataType.DateTime: t = typeof(DateTime); break;
        case DataType.Decimal: t = typeof(decimal); break;
        case DataType.Double: t = typeof(double); break;
        case DataType.Guid: t = typeof(Guid); break;
        case DataType.Int16: t = typeof(Int16); break;
        case DataType.Int32: t = typeof(Int32); break;
        case DataType.Int64: t = typeof(Int64); break;
        case DataType.Object: t = typeof(Object); break;
        case DataType.SByte: t = typeof(SByte); break;
        case DataType.Single: t = typeof(Single); break;
        case DataType.String: t = typeof(string); break;
        case DataType.UByte: t = typeof(Byte); break;
        case DataType.UInt16: t = typeof(UInt16); break;
        case DataType.UInt32: t = typeof(UInt32); break;
        case DataType.UInt64: t = typeof(UInt64); break;
      }

      return t;
    }

    /// <summary>
    /// Converts a type to an enumeration value or DataType.Object.
    /// </summary>
    /// <param name="nType">The type to be converted.</param>
    /// <returns>The enumeration value of the type given, or DataType.Object for any type not predefined.</returns>
    /// <help>ctlBaseDatabaseView class help, the StoreTypeToType method.</help>
    public static DataType TypeToDataType(Type nType)
    {
      // Any type not listed, including enum and nullable types, maps to Object, as does a null
      // nType.
      DataType dt = DataType.Object;
      if (nType == typeof(bool)) { dt = DataType.Boolean; }
      else if (nType == typeof(byte)) { dt = DataType.Byte; }
      else if (nType == typeof(byte[])) { dt = DataType.ByteArray; }
      else if (nType == typeof(char)) { dt = DataType.Char; }
      else if (nType == typeof(DateTime)) { dt = DataType.DateTime; }
      else if (nType == typeof(decimal)) { dt = DataType.Decimal; }
      else if (nType == typeof(double)) { dt = DataType.Double; }
      else if (nType == typeof(Guid)) { dt = DataType.Guid; }
      else if (nType == typeof(Int16)) { dt = DataType.Int16; }
      else if (nType == typeof(Int32)) { dt = DataType.Int32; }
      else if (nType == typeof(Int64)) { dt = DataType.Int64; }
      else if (nType == typeof(Object)) { dt = DataType.Object; }
      else if (nType == typeof(SByte)) { dt = DataType.SByte; }
      else if (nType == typeof(Single)) { dt = DataType.Single; }
      else if (nType == typeof(string)) { dt = DataType.String; }
      else if (nType == typeof(Byte)) { dt = DataType.Byte; }
      else if (nType == typeof(UInt16)) { dt = DataType.UInt16; }
      else if (nType == typeof(UInt32)) { dt = DataType.UInt32; }
      else if (nType == typeof(UInt64)) { dt = DataType.UInt64; }

      return dt;
    }

    /// <summary>
    /// Determines if a given string contains only hexadecimal characters.
    /// </summary>
    /// <param name="nStr">The string in question.</param>
    /// <returns>True if the string contains only hexadecimal characters (non-case sensitive),
    /// false if anything other than hex is found in the string.</returns>
    public static bool IsHexString(string nStr)
    {
      // An empty string counts as hex, and a null string throws.
      foreach (char c in nStr)
      {
        if (!IsHex(c))
        {
          return false;
        }
      }

      //	If we get here the string must be all hex.
      return true;
    }

    /// <summary>
    /// Determines if a given string contains only characters that are a digit between 0 and 9
    /// as per the definition in CultureInfo.
    /// </summary>
    /// <param name="nStr">The string in question.</param>
    /// <returns>True if the string contains only digits (non-case sensitive),
    /// false if anything other than digits in CultureInfo is found in the string.</returns>
    public static bool IsNumString(string nStr)
    {
      foreach (char c in nStr)
      {
        // Char.IsDigit accepts any Unicode decimal digit, not only ASCII 0-9. An empty string
        // returns true.
        if (!Char.IsDigit(c))
        {
          return false;
        }
      }

      //	If we get here the string must be all digits.
      return true;
    }

    /// <summary>
    /// Gets the value of nPath in nSourceObject.
    /// </summary>
    /// <param name="nPath">The path to the property (delimited by dots '.').</param>
    /// <param name="nSourceObject">The object to search.</param>
    /// <returns>Returns the value of the property or null if there was a null valued property in the path.</returns>
    internal static object GetProperty(string nPath, object nSourceObject)
    {
      object val = null;
      // A null or empty path returns null without touching the source object.
      if (nPath != null && nPath != string.Empty)
      {
        string[] p = nPath.Split('.');

        val = nSourceObject;
        foreach (string oName in p)
        {
          // Each segment is looked up on the runtime type of the current value, not on a declared
          // type.
          PropertyInfo pi = val.GetType().GetProperty(oName);
          if (pi == null)
          {
            // The message names the whole path, not the segment that failed.
            throw new ApplicationException(string.Format("Property '{0}' not a member of '{1}'.", nPath, nSourceObject.GetType().Name));
          }

          val = pi.GetValue(val, null);
          // A null value part-way along the path stops the walk and returns null rather than
          // throwing.
          if (val == null)
          {
            break;
          }
        }
      }

      return val;
    }

    /// <summary>
    /// Sets the value of nPath in nSourceObject.
    /// </summary>
    /// <param name="nPath">The path to the property (delimited by dots '.').</param>
    /// <param name="nSourceObject">The object to search.</param>
    /// <param name="nValue">The value to be set in the bound object.</param>
    internal static void SetProperty(string nPath, object nSourceObject, object nValue)
    {
      object val = null;
      if (nPath != null && nPath != string.Empty)
      {
        string[] p = nPath.Split('.');

        val = nSourceObject;
        // Walks every segment but the last, then sets the last one on the object reached.
        for (int i = 0; i < p.Length - 1; i++)
        {
          val = val.GetType().GetProperty(p[i]).GetValue(val, null);
          if (val == null)
          {
            break;
          }
        }

        // A null intermediate value makes the set silently do nothing.
        if (val != null)
        {
          val.GetType().GetProperty(p[p.Length - 1]).SetValue(val, nValue, null);
        }
      }
    }
    #endregion Static methods

    #region Private methods
    /// <summary>
    /// Converts a string of hex characters to a byte array.
    /// </summary>
    /// <param name="nStr">The string to convert.</param>
    /// <returns>The converted byte array.</returns>
    public static byte[] HexStringToBytes(string nStr)
    {
      // Null stays null and an empty string gives an empty array, matching BytesToHexString.
      if (nStr == null)
      {
        return null;
      }
      else if (nStr.Length == 0)
      {
        return new byte[0];
      }

      //
      //	Ensure a byte aligned byte array.
      //
      byte[] bytes = new byte[(nStr.Length + 1) / 2];

      // With an odd length the last byte holds only a high nibble. Example: "ABC" gives 0xAB,
      // 0xC0, and "1f" gives 0x1F.
      for (int i = 0; i < nStr.Length; i++)
      {
        if (i % 2 == 0)
        {
          //	Leading digit...
          bytes[i / 2] = (byte)(HexDigit(nStr[i]) << 4);
        }
        else
        {
          //	Lagging digit...
          bytes[i / 2] |= HexDigit(nStr[i]);
        }
      }

      //	Return the converted byte array.
      return bytes;
    }

    /// <summary>
    /// Converts a byte array to a hex string.
    /// </summary>
    /// <param name="nBytes">The byte array to convert.</param>
    /// <returns>The converted string.</returns>
    public static string BytesToHexString(byte[] nBytes)
    {
      if (nBytes == null)
      {
        return null;
      }
      else if (nBytes.Length == 0)
      {
        return string.Empty;
      }

      //
      //	Now actually do the conversion...
      //
      string str = "";
      // Example: 0x1F, 0xA0 gives "1FA0". Letters are always upper case.
      foreach (byte b in nBytes)
      {
        str += HexChar((byte)(b >> 4));
        str += HexChar((byte)(b & 0xf));
      }

      //	Return the converted string.
      return str;
    }

    /// <summary>
    /// Determines if a given character is a hex digit.
    /// </summary>
    /// <param name="nChar">The character in question.</param>
    /// <returns>True if it is a hex digit, false if not.</returns>
    private static bool IsHex(char nChar)
    {
      // Upper-casing first makes a-f count as hex.
      char c = Char.ToUpper(nChar);

      return (c >= '0' && c <= '9') || (c >= 'A' && c <= 'F');
    }

    /// <summary>
    /// Calculates the integer value of a hex digit.
    /// </summary>
    /// <param name="c">The character control to be converted.</param>
    /// <returns>The integral value of the digit given.</returns>
    private static Byte HexDigit(char c)
    {
      char ch = Char.ToUpper(c);

      if (ch >= '0' && ch <= '9') { return (byte)(c - '0'); }
      if (ch >= 'A' && ch <= 'F') { return (byte)(ch - 'A' + 10); }

      // Any character that is not hex yields 0, so malformed input converts without an error.
      return 0;
    }

    /// <summary>
    /// Calculates the hex character of a given digit.
    /// </summary>
    /// <param name="nByte">The byte to be converted.</param>
    /// <returns>The character constant of the given byte value.</returns>
    private static char HexChar(byte nByte)
    {
      if (nByte >= 0 && nByte <= 9) { return (char)('0' + nByte); }
      if (nByte >= 10 && nByte <= 15) { return (char)('A' + (nByte - 10)); }

      // BytesToHexString passes only nibbles 0-15, so it never gets '*' from here.
      return '*';
    }
    #endregion Private methods
  }
}
