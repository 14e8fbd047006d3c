/*
 * Adds reads by column name to IDataReader that take a fallback value, including one for SQL XML
 * columns.
 */
using System.Data;
using System.Data.SqlTypes;

namespace Brinofen.Common.Data
{
    public interface IExtendedDataReader : IDataReader
    {
        T TryGetValue<T>(string columnName, T defaultValue);
        SqlXml TryGetXmlValue(string columnName, SqlXml defaultValue);
    }
}
