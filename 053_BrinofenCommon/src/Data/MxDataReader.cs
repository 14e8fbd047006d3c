/*
 * Gives callers a forgiving column read on top of any IDataReader, while every standard reader
 * member forwards straight to the wrapped one. Name lookups use a case-insensitive map from name
 * to ordinal. The map is built on the first lookup in a result set and thrown away by NextResult,
 * so column names are scanned once per result set. TryGetValue returns the raw value when it
 * already has type T, then handles enums, and otherwise falls back to Convert.ChangeType.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Globalization;
using System.IO;
using System.Xml;

namespace Brinofen.Common.Data
{
    /// <summary>
    /// Wraps a provider's reader so that DataHelper.TryGetValueFromReader (and RENVATEC's
    /// MxDataUtility) read columns through TryGetValue: a missing column or a database null gives the
    /// default, nullable and enum types are converted to. Closing or disposing it closes the inner reader.
    /// </summary>
    public class MxDataReader : IExtendedDataReader, RENVATEC.Utilities.IExtendedDataReader
    {
        private readonly IDataReader _reader;
        /// <summary>
        /// Null until the first lookup of a result set, and null again after NextResult.
        /// </summary>
        private Dictionary<string, int> _ordinals;

        public MxDataReader(IDataReader reader)
        {
            if (reader == null) throw new ArgumentNullException("reader");
            _reader = reader;
        }

        public T TryGetValue<T>(string columnName, T defaultValue)
        {
            int ordinal = FindOrdinal(columnName);
            if (ordinal < 0 || _reader.IsDBNull(ordinal)) return defaultValue;

            object value = _reader.GetValue(ordinal);
            // A boxed value already of T, or of the type under a nullable T, is returned
            // unconverted; e.g. an int column read as int? takes this path.
            if (value is T) return (T)value;

            // For a nullable T the conversion targets the underlying type; e.g. an int 5 read as
            // long? becomes 5L, which then unboxes into long?.
            Type type = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
            if (type.IsEnum)
            {
                // Text is parsed by enum member name ignoring case, and a number is mapped by
                // value; an unknown name throws ArgumentException.
                return (T)(value is string ? Enum.Parse(type, (string)value, true) : Enum.ToObject(type, value));
            }
            // Invariant culture keeps text-to-number conversion independent of the machine's
            // locale; a value that cannot convert throws instead of giving the default.
            return (T)Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }

        public SqlXml TryGetXmlValue(string columnName, SqlXml defaultValue)
        {
            int ordinal = FindOrdinal(columnName);
            if (ordinal < 0 || _reader.IsDBNull(ordinal)) return defaultValue;

            // SQL Server readers give the native XML value; any other provider's value is taken as
            // text and wrapped in an XmlReader.
            var sqlReader = _reader as SqlDataReader;
            if (sqlReader != null) return sqlReader.GetSqlXml(ordinal);
            return new SqlXml(XmlReader.Create(new StringReader(Convert.ToString(_reader.GetValue(ordinal)))));
        }

        /// <summary>
        /// Column names are matched ignoring case, as the provider's own name lookup does; -1 when
        /// the result set has no such column.
        /// </summary>
        private int FindOrdinal(string columnName)
        {
            if (_ordinals == null)
            {
                _ordinals = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
                for (int i = 0; i < _reader.FieldCount; i++)
                {
                    // A repeated name keeps its first ordinal, whether it is Id from two joined
                    // tables or a name differing only in case; Add would throw on the duplicate
                    // key.
                    if (!_ordinals.ContainsKey(_reader.GetName(i))) _ordinals.Add(_reader.GetName(i), i);
                }
            }
            int ordinal;
            return _ordinals.TryGetValue(columnName, out ordinal) ? ordinal : -1;
        }

        #region IDataReader Members

        public bool NextResult()
        {
            // The next result set can have different columns, so the map is dropped and rebuilt on
            // demand.
            _ordinals = null;
            return _reader.NextResult();
        }

        public void Close() { _reader.Close(); }
        public void Dispose() { _reader.Dispose(); }
        public int Depth { get { return _reader.Depth; } }
        public bool IsClosed { get { return _reader.IsClosed; } }
        public int RecordsAffected { get { return _reader.RecordsAffected; } }
        public DataTable GetSchemaTable() { return _reader.GetSchemaTable(); }
        public bool Read() { return _reader.Read(); }
        public int FieldCount { get { return _reader.FieldCount; } }
        public object this[int i] { get { return _reader[i]; } }
        /// <summary>
        /// Uses the inner reader's own name lookup, not the cached map, so a missing column behaves
        /// as that provider decides.
        /// </summary>
        public object this[string name] { get { return _reader[name]; } }
        public bool GetBoolean(int i) { return _reader.GetBoolean(i); }
        public byte GetByte(int i) { return _reader.GetByte(i); }
        public long GetBytes(int i, long fieldOffset, byte[] buffer, int bufferoffset, int length) { return _reader.GetBytes(i, fieldOffset, buffer, bufferoffset, length); }
        public char GetChar(int i) { return _reader.GetChar(i); }
        public long GetChars(int i, long fieldoffset, char[] buffer, int bufferoffset, int length) { return _reader.GetChars(i, fieldoffset, buffer, bufferoffset, length); }
        public IDataReader GetData(int i) { return _reader.GetData(i); }
        public string GetDataTypeName(int i) { return _reader.GetDataTypeName(i); }
        public DateTime GetDateTime(int i) { return _reader.GetDateTime(i); }
        public decimal GetDecimal(int i) { return _reader.GetDecimal(i); }
        public double GetDouble(int i) { return _reader.GetDouble(i); }
        public Type GetFieldType(int i) { return _reader.GetFieldType(i); }
        public float GetFloat(int i) { return _reader.GetFloat(i); }
        public Guid GetGuid(int i) { return _reader.GetGuid(i); }
        public short GetInt16(int i) { return _reader.GetInt16(i); }
        public int GetInt32(int i) { return _reader.GetInt32(i); }
        public long GetInt64(int i) { return _reader.GetInt64(i); }
        public string GetName(int i) { return _reader.GetName(i); }
        public int GetOrdinal(string name) { return _reader.GetOrdinal(name); }
        public string GetString(int i) { return _reader.GetString(i); }
        public object GetValue(int i) { return _reader.GetValue(i); }
        public int GetValues(object[] values) { return _reader.GetValues(values); }
        public bool IsDBNull(int i) { return _reader.IsDBNull(i); }

        #endregion
    }
}
