using System;

namespace DorteRix.Common.DataConversion
{
    /// <summary>
    /// The datatypes that are supported by the .NET framework.
    /// </summary>
    internal enum DataType
    {
        /// <summary>
        /// Boolean is the first member and so the value 0.
        /// </summary>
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
        UInt64
    }
}
