/*
 * Loads the rows of one check from the Details source, either all of them or only those of one
 * dtl_type, and turns them into typed lists. Each instance method calls a static reader method,
 * wraps the reader in a DetailList and, for the typed lists, maps every Detail into a MenuItem,
 * Tender, Discount or Surcharge. The five reader methods share one pattern: reuse a given
 * transaction's connection or open their own, run a parameterized SELECT, and return an
 * MxDataReader. The single-argument overloads pass a null transaction, so they always open a fresh
 * connection.
 */
namespace Brinofen.POS.Obrerix.Data
{
    using BusinessObjects;
    using Brinofen.Common.Data;
    using Brinofen.POS.Obrerix.Data.Interface;
    using Interface;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;

    public class DetailRepository : IDetailRepository
    {
        /// <summary>
        /// Returns every detail row of the check with no type filter; it is the only lookup that
        /// takes chk_seq as a long and binds it as BigInt.
        /// </summary>
        public DetailList GetCheckDetails(long chk_seq)
        {
            return new DetailList(GetCheckDetails_Reader(chk_seq));
        }

        public List<MenuItem> GetCheckMenuItems(int chk_seq)
        {
            // Builds the DetailList from rows with dtl_type 'M' and wraps each Detail in a
            // MenuItem; the other typed lookups below follow the same pattern with their own
            // reader and wrapper type.
            return (new DetailList(GetCheckMenuItems_Reader(chk_seq))).Select<Detail, MenuItem>(menuItem => new MenuItem(menuItem))
                .ToList();
        }

        public List<Tender> GetCheckTenders(int chk_seq)
        {

            return (new DetailList(GetCheckTenders_Reader(chk_seq))).Select<Detail, Tender>(menuItem => new Tender(menuItem))
                .ToList();
        }

        public List<Discount> GetCheckDiscounts(int chk_seq)
        {
            return (new DetailList(GetCheckDiscounts_Reader(chk_seq))).Select<Detail, Discount>(menuItem => new Discount(menuItem))
                .ToList();
        }

        public List<Surcharge> GetCheckSurcharges(int chk_seq)
        {
            return (new DetailList(GetCheckSurcharges_Reader(chk_seq))).Select<Detail, Surcharge>(menuItem => new Surcharge(menuItem))
                .ToList();
        }

        #region CHECK DETAIL READER

        /// <SUMMARY>
        /// Reads records from the Details view based on input parameters.
        /// </SUMMARY>
        public static IDataReader GetCheckDetails_Reader(long chk_seq, IDbTransaction transaction)
        {

            // Declared outside the try so the catch block can close a connection this method
            // opened before the failure.
            IDbConnection connection = null;

            try
            {

                // Without a transaction the method owns the connection and opens a new one from
                // the configured connection string; with one, the command must run on the
                // transaction's connection to take part in it.
                if (transaction == null) {

                    connection = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString);
                    connection.Open();
                }
                else {

                    connection = transaction.Connection;
                }

                const string commandText = @"SELECT
            *
        FROM Details
        WHERE chk_seq = @chk_seq
";



                IDbCommand command = DataHelper.CreateCommand(commandText, connection, CommandType.Text, transaction);

                // The value is sent as a parameter rather than written into the SQL text; chk_seq
                // is bound as BigInt here to match the long argument, while the filtered readers
                // take an int and bind Int.
                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.BigInt, DataHelper.ParameterDbValue(chk_seq)));

                // CloseConnection ties the connection's lifetime to the returned reader, so
                // closing the reader frees the connection; with a caller's transaction, Default
                // leaves the connection open for the caller's later work.
                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                // The reader is returned open and must be closed by the caller; in the
                // owned-connection case that close is what releases the connection.
                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                // Only a connection this method opened is closed on failure, since a transaction's
                // connection belongs to the caller; connection is still null here if creating it
                // threw.
                if (transaction == null)
                    DataHelper.CloseConnection(connection);
                // The exception is rethrown only when DataHelper.HandleException returns true;
                // otherwise it is swallowed and execution falls through to return null.
                if (DataHelper.HandleException(ex))
                    throw;
            }
            // Reached only after a swallowed exception, so callers must expect null;
            // GetCheckDetails, for example, passes the result straight into a DetailList.
            return null;
        }


        #region OVERLOADS

        /// <summary>
        /// Overload with no transaction, so the reader runs on a fresh connection that closes
        /// together with it.
        /// </summary>
        public static IDataReader GetCheckDetails_Reader(long chk_seq)
        {
            return GetCheckDetails_Reader(chk_seq, null);
        }

        #endregion

        #endregion

        #region CHECK MENU ITEM READERS

        /// <SUMMARY>
        /// Reads records from the Details view based on input parameters.
        /// </SUMMARY>
        public static IDataReader GetCheckMenuItems_Reader(int chk_seq, IDbTransaction transaction)
        {

            IDbConnection connection = null;

            try
            {

                if (transaction == null) {

                    connection = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString);
                    connection.Open();
                }
                else {

                    connection = transaction.Connection;
                }

                // Same pattern as GetCheckDetails_Reader, narrowed to rows with dtl_type 'M', the
                // rows the repository turns into MenuItem objects.
                const string commandText = @"SELECT
            *
        FROM Details
        WHERE chk_seq = @chk_seq AND dtl_type = 'M'
";



                IDbCommand command = DataHelper.CreateCommand(commandText, connection, CommandType.Text, transaction);

                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.Int, DataHelper.ParameterDbValue(chk_seq)));

                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(connection);
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }


        #region OVERLOADS

        public static IDataReader GetCheckMenuItems_Reader(int chk_seq)
        {
            return GetCheckMenuItems_Reader(chk_seq, null);
        }

        #endregion

        #endregion

        #region CHECK TENDER READERS

        /// <SUMMARY>
        /// Reads records from the Details view based on input parameters.
        /// </SUMMARY>
        public static IDataReader GetCheckTenders_Reader(int chk_seq, IDbTransaction transaction)
        {

            IDbConnection connection = null;

            try
            {

                if (transaction == null) {

                    connection = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString);
                    connection.Open();
                }
                else {

                    connection = transaction.Connection;
                }

                // Narrowed to dtl_type 'T' rows, which GetCheckTenders wraps as Tender objects.
                const string commandText = @"SELECT
            *
        FROM Details
        WHERE chk_seq = @chk_seq AND dtl_type = 'T'
";



                IDbCommand command = DataHelper.CreateCommand(commandText, connection, CommandType.Text, transaction);

                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.Int, DataHelper.ParameterDbValue(chk_seq)));

                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(connection);
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }


        #region OVERLOADS

        public static IDataReader GetCheckTenders_Reader(int chk_seq)
        {
            return GetCheckTenders_Reader(chk_seq, null);
        }

        #endregion

        #endregion

        #region CHECK DISCOUNT READERS

        /// <SUMMARY>
        /// Reads records from the Details view based on input parameters.
        /// </SUMMARY>
        public static IDataReader GetCheckDiscounts_Reader(int chk_seq, IDbTransaction transaction)
        {

            IDbConnection connection = null;

            try
            {

                if (transaction == null) {

                    connection = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString);
                    connection.Open();
                }
                else {

                    connection = transaction.Connection;
                }

                // Narrowed to dtl_type 'D' rows, which GetCheckDiscounts wraps as Discount
                // objects.
                const string commandText = @"SELECT
            *
        FROM Details
        WHERE chk_seq = @chk_seq AND dtl_type = 'D'
";



                IDbCommand command = DataHelper.CreateCommand(commandText, connection, CommandType.Text, transaction);

                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.Int, DataHelper.ParameterDbValue(chk_seq)));

                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(connection);
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }


        #region OVERLOADS

        public static IDataReader GetCheckDiscounts_Reader(int chk_seq)
        {
            return GetCheckDiscounts_Reader(chk_seq, null);
        }

        #endregion

        #endregion

        #region CHECK SURCHARGE READERS

        /// <SUMMARY>
        /// Reads records from the Details view based on input parameters.
        /// </SUMMARY>
        public static IDataReader GetCheckSurcharges_Reader(int chk_seq, IDbTransaction transaction)
        {

            IDbConnection connection = null;

            try
            {

                if (transaction == null) {

                    connection = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString);
                    connection.Open();
                }
                else {

                    connection = transaction.Connection;
                }

                // Narrowed to dtl_type 'S' rows, which GetCheckSurcharges wraps as Surcharge
                // objects.
                const string commandText = @"SELECT
            *
        FROM Details
        WHERE chk_seq = @chk_seq AND dtl_type = 'S'
";



                IDbCommand command = DataHelper.CreateCommand(commandText, connection, CommandType.Text, transaction);

                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.Int, DataHelper.ParameterDbValue(chk_seq)));

                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(connection);
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }


        #region OVERLOADS

        /// <summary>
        /// Like the other single-argument overloads this opens its own connection; pass a
        /// transaction to the two-argument form to read inside an existing unit of work.
        /// </summary>
        public static IDataReader GetCheckSurcharges_Reader(int chk_seq)
        {
            return GetCheckSurcharges_Reader(chk_seq, null);
        }

        #endregion

        #endregion

    }
}
