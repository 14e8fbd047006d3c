/*
 * Checks the data helpers the way insert and read code combines them. One part builds a SqlCommand
 * whose identity returns through an output parameter and turns null values into DBNull. The other
 * reads typed values with fallbacks from a data reader, a dictionary and a DataRow. No database is
 * opened: the test sets the output parameter's value itself before reading it back.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Xunit;

namespace LiveLink.Tests.BrinofenCommon
{
    public class DataHelperTests
    {
        /// <summary>
        /// Used to show enum conversion from an int column and from text.
        /// </summary>
        private enum Status { Unknown, Open, Closed }

        [Fact]
        public void InsertWithIdentity_SendsNullMarkersAsDbNullAndReadsTheIdentityBack()
        {
            // As the SalesMain repositories build an insert: values through ParameterDbValue, the
            // identity as an output parameter filled by the statement GetIdentity appends.
            var command = new SqlCommand("INSERT INTO tbSalesMain (ParentId) VALUES (@ParentId)" + DataHelper.GetIdentity("@SalesMainID"));
            // The trailing true makes @SalesMainID an output parameter with size 8, as the asserts
            // below confirm.
            command.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(long.MinValue), true));
            // A null long? becomes DBNull.Value.
            command.Parameters.Add(DataHelper.CreateParameter("@ParentId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue((long?)null)));
            // This overload takes no size, and a plain 7 passes through unchanged.
            command.Parameters.Add(DataHelper.CreateParameter("@Count", SqlDbType.Int, DataHelper.ParameterDbValue(7)));

            // GetIdentity appends a statement that assigns Scope_Identity() to the named variable,
            // so the inserted row's identity comes back in the output parameter.
            Assert.EndsWith("Select @SalesMainID = Scope_Identity()", command.CommandText);
            Assert.Equal(ParameterDirection.Output, command.Parameters["@SalesMainID"].Direction);
            Assert.Equal(8, command.Parameters["@SalesMainID"].Size);
            Assert.Equal(DBNull.Value, command.Parameters["@ParentId"].Value);
            Assert.Equal(7, command.Parameters["@Count"].Value);

            command.Parameters["@SalesMainID"].Value = 42L; // as the server writes it back
            // GetIdentityValue reads that parameter back as the requested type.
            Assert.Equal(42L, DataHelper.GetIdentityValue<long>(command, "@SalesMainID"));
        }

        [Fact]
        public void TryGetValueFromReader_OverMxDataReader_GivesDefaultsAndConvertsTypes()
        {
            var table = new DataTable();
            table.Columns.Add("Amount", typeof(decimal));
            table.Columns.Add("Qty", typeof(long));
            table.Columns.Add("State", typeof(int));
            table.Rows.Add(DBNull.Value, 3L, 2);

            using (IDataReader reader = new MxDataReader(table.CreateDataReader()))
            {
                Assert.True(reader.Read());
                // A DBNull cell yields the supplied default, -1 here.
                Assert.Equal(-1m, DataHelper.TryGetValueFromReader(reader, "Amount", -1m));
                // A column that does not exist yields the default instead of throwing.
                Assert.Equal("none", DataHelper.TryGetValueFromReader(reader, "Missing", "none"));
                // "qty" matches the Qty column despite the different case, and the long 3 converts
                // to int?.
                Assert.Equal(3, DataHelper.TryGetValueFromReader<int?>(reader, "qty", null));
                // The int 2 converts to Status.Closed, the enum member with that value.
                Assert.Equal(Status.Closed, DataHelper.TryGetValueFromReader(reader, "State", Status.Unknown));
            }
        }

        [Fact]
        public void TryGetValueFromDictionaryAndRow_ParseAndFallBackToDefaults()
        {
            IDictionary values = new Hashtable { { "State", "Open" }, { "Amount", "12.50" }, { "Empty", "" }, { "Null", null } };
            // Text values are parsed into the default's type: "Open" becomes an enum member and
            // "12.50" a decimal.
            Assert.Equal(Status.Open, DataHelper.TryGetValueFromDictionary(values, "State", Status.Unknown));
            Assert.Equal(12.5m, DataHelper.TryGetValueFromDictionary(values, "Amount", 0m));
            // An empty string, a null entry and a missing key all fall back to the default.
            Assert.Equal(9, DataHelper.TryGetValueFromDictionary<int?>(values, "Empty", 9));
            Assert.Equal("d", DataHelper.TryGetValueFromDictionary(values, "Null", "d"));
            Assert.Equal(1, DataHelper.TryGetValueFromDictionary(values, "Missing", 1));

            var table = new DataTable();
            table.Columns.Add("Id", typeof(long));
            table.Columns.Add("Name", typeof(string));
            var row = table.Rows.Add(5L, DBNull.Value);
            // A long column converts to int?, while a DBNull cell and an unknown column both give
            // the default.
            Assert.Equal(5, DataHelper.TryGetValueFromRow<int?>(row, "Id", null));
            Assert.Equal("x", DataHelper.TryGetValueFromRow(row, "Name", "x"));
            Assert.Equal(0, DataHelper.TryGetValueFromRow(row, "Missing", 0));
        }
    }
}
