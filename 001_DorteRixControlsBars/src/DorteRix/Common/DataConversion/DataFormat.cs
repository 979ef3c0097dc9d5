using System;

namespace DorteRix.Common.DataConversion
{
    /// <summary>
    /// The valid data formats available for conversion.
    /// </summary>
    internal enum DataFormat
    {
        /// <summary>
        /// Default is the first member and so the value 0.
        /// </summary>
        Default,
        Custom,
        NumericString,
        HexString,
        TrimString,
        DateShort,
        DateLong,
        Time,
        DateTime,
        DateTimeLong,
        Currency,
        TickMark,
        RadioButton,
        Image,

    }
}
