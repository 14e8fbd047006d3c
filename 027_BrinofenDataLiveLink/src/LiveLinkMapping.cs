/*
 * Reads and writes tbLiveLinkMapping rows, each pairing a MappingType and Code with a Name and
 * Category. Rows can be addressed two ways: GetMapping_Reader and SaveMapping locate them by the
 * MappingType and Code pair, while the Update, Insert, Delete and Select methods use the numeric
 * LiveLinkMappingId. Every method uses the same connection rule: with a null transaction it opens
 * a connection and releases it itself, otherwise it runs on the transaction's connection and
 * leaves it open. Exceptions pass through DataHelper.HandleException, and a swallowed one makes
 * the method return 0 or null.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;

namespace Brinofen.Data.LiveLink
{
  /// <summary>
  /// Stateless static class. Each overload without a transaction argument forwards null, so it runs
  /// independently on a fresh connection.
  /// </summary>
  public class LiveLinkMapping
  {
    /// <summary>
    /// used By ifc 	PMSClsMapping_svc: 		do Not delete (카网府 울롸)
    /// </summary>
    /// <returns>IDataReader</returns>
    public static IDataReader GetMapping_Reader(string mappingType, string code, IDbTransaction transaction)
    {
      // Null until the connection is created, so the catch block may receive null.
      IDbConnection conn=null;
      try
      {
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }
        // SELECT * returns columns in table-definition order, so callers should read fields by
        // name. More than one row is returned if the pair is not unique in the table.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"select * from tbLiveLinkMapping where MappingType = @MappingType and Code = @Code
", conn, CommandType.Text, transaction);
        cmd.Parameters.Add(DataHelper.CreateParameter("@MappingType", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(mappingType)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Code", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(code)));
        // On an owned connection the reader closes the connection when it is closed, so the caller
        // must close the returned reader; inside a transaction the connection stays open for
        // further commands.
        CommandBehavior com = (transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default);
        return new MxDataReader(cmd.ExecuteReader(com));
      }
      catch (Exception ex)
      {
        // Closes only on failure and only a connection this method opened, because on success the
        // reader still needs it.
        if (transaction == null)
            DataHelper.CloseConnection(conn);
        // If HandleException returns false, the null below is returned instead of a reader.
        if (DataHelper.HandleException(ex)) throw;
      }
      return null;
    }
    /// <summary>
    /// used By ifc 	PMSClsMapping_svc: 		do Not delete (카网府 울롸)
    /// </summary>
    /// <returns>IDataReader</returns>
    public static IDataReader GetMapping_Reader(string mappingType, string code)
    {
      return GetMapping_Reader(mappingType, code, null);
    }


    /// <summary>
    /// 李備
    /// </summary>
    /// <returns>int</returns>
    public static int SaveMapping(string mappingType, string code, string name, string category, IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;
      try
      {
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }
        // Upsert keyed on MappingType and Code: an existing pair gets a new Name and Category, and
        // a new pair is inserted. The EXISTS probe is not counted, so the result is the rows
        // touched by whichever branch ran: 1 for a single row, or more if several rows share the
        // pair.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"if exists (select * from tbLiveLinkMapping where MappingType = @MappingType and Code = @Code)
      update tbLiveLinkMapping set Name = @Name, Category = @Category where MappingType = @MappingType and Code = @Code
      else
      insert tbLiveLinkMapping (MappingType, Code, Name, Category) values (@MappingType, @Code, @Name, @Category)
", conn, CommandType.Text, transaction);
        cmd.Parameters.Add(DataHelper.CreateParameter("@MappingType", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(mappingType)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Code", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(code)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Name", SqlDbType.NVarChar, 200, DataHelper.ParameterDbValue(name)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Category", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(category)));
        // Remains 0 if the exception is swallowed.
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        // Closes only a connection this method opened, on success and failure alike.
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }

    /// <summary>
    /// 李備
    /// </summary>
    /// <returns>int</returns>
    public static int SaveMapping(string mappingType, string code, string name, string category)
    {
      return SaveMapping(mappingType, code, name, category,null);
    }


    /// <summary>
    /// Updates a record in the tbLiveLinkMapping table.
    /// </summary>
    public static int UpdateLiveLinkMapping(long? liveLinkMappingId
      , string mappingType
      , string code
      , string name
      , string category, 
      IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;

      try
      {
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }

        // Unlike SaveMapping, this locates the row by id and can also change MappingType and Code.
        // Every column is written, so all values must be supplied; the result is 0 when the id is
        // not found.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Update tbLiveLinkMapping Set 
        [MappingType] = @MappingType,
        [Code] = @Code,
        [Name] = @Name,
        [Category] = @Category
 Where 
    LiveLinkMappingId = @LiveLinkMappingId
", conn, CommandType.Text, transaction);

        // Sizes 50, 50, 200 and 50 set the declared lengths for MappingType, Code, Name and
        // Category.
        cmd.Parameters.Add(DataHelper.CreateParameter("@LiveLinkMappingId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(liveLinkMappingId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@MappingType", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(mappingType)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Code", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(code)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Name", SqlDbType.NVarChar, 200, DataHelper.ParameterDbValue(name)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Category", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(category)));
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }
    /// <summary>
    /// Id-based update on its own connection.
    /// </summary>
    public static int UpdateLiveLinkMapping(long? liveLinkMappingId
      , string mappingType
      , string code
      , string name
      , string category)
    {
      return UpdateLiveLinkMapping(liveLinkMappingId
      , mappingType
      , code
      , name
      , category,
      null);
    }

    /// <summary>
    /// Inserts a record into the tbLiveLinkMapping table.
    /// </summary>
    public static int InsertLiveLinkMapping(out long? liveLinkMappingId
      , string mappingType
      , string code
      , string name
      , string category, 
      IDbTransaction transaction)
    {
      int count = 0;
      // An out parameter must be assigned on every path; it stays null if the insert fails and the
      // error is swallowed.
      liveLinkMappingId = null;
      IDbConnection conn=null;

      try
      {
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }

        // DataHelper.GetIdentity appends text so the same command returns the generated
        // LiveLinkMappingId, which is not in the column list. Nothing here checks for an existing
        // MappingType and Code pair, so use SaveMapping when duplicates must be avoided.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Insert into tbLiveLinkMapping (
    [MappingType],
    [Code],
    [Name],
    [Category]
) Values (
    @MappingType,
    @Code,
    @Name,
    @Category)
" + DataHelper.GetIdentity("@LiveLinkMappingId"), conn, CommandType.Text, transaction);

        // The trailing true argument sets this parameter apart from the input parameters; it
        // carries the generated key back to the caller.
        cmd.Parameters.Add(DataHelper.CreateParameter("@LiveLinkMappingId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(liveLinkMappingId), true));
        cmd.Parameters.Add(DataHelper.CreateParameter("@MappingType", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(mappingType)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Code", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(code)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Name", SqlDbType.NVarChar, 200, DataHelper.ParameterDbValue(name)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Category", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(category)));
        count = cmd.ExecuteNonQuery();
        // Valid only after ExecuteNonQuery has run.
        liveLinkMappingId = DataHelper.GetIdentityValue<long>(cmd, "@LiveLinkMappingId");
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }
    /// <summary>
    /// Inserts a record into the tbLiveLinkMapping table.
    /// </summary>
    public static int InsertLiveLinkMapping(out long? liveLinkMappingId
      , string mappingType
      , string code
      , string name
      , string category)
    {
      // Passes the out parameter straight through, so the caller receives the new id from the
      // inner call.
      return InsertLiveLinkMapping(out liveLinkMappingId
      , mappingType
      , code
      , name
      , category, null);
    }


    /// <summary>
    /// Deletes by id and returns rows affected, 0 when the id is absent.
    /// </summary>
    public static int DeleteLiveLinkMapping(long? liveLinkMappingId, IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;

      try
      {
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }
        // The second literal starts with a space so the table name and WHERE stay separate.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Delete from tbLiveLinkMapping " +
          @" Where 
    LiveLinkMappingId = @LiveLinkMappingId
", conn, CommandType.Text, transaction);
        cmd.Parameters.Add(DataHelper.CreateParameter("@LiveLinkMappingId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(liveLinkMappingId)));
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }
    public static int DeleteLiveLinkMapping(long? liveLinkMappingId)
    {
      return DeleteLiveLinkMapping(liveLinkMappingId,null);
    }


    /// <summary>
    /// Returns zero or one row for the id, following the same connection rules as
    /// GetMapping_Reader.
    /// </summary>
    public static IDataReader SelectLiveLinkMapping_Reader(long? liveLinkMappingId, IDbTransaction transaction)
    {
      IDbConnection conn=null;
      try
      {
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }

        IDbCommand cmd = DataHelper.CreateCommand(
          @"Select 
        [LiveLinkMappingId],
        [MappingType],
        [Code],
        [Name],
        [Category]
     From tbLiveLinkMapping 
  Where 
    LiveLinkMappingId = @LiveLinkMappingId
", conn, CommandType.Text, transaction);

        cmd.Parameters.Add(DataHelper.CreateParameter("@LiveLinkMappingId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(liveLinkMappingId)));

        // Ties an owned connection's lifetime to the reader; a transaction's connection stays
        // open.
        CommandBehavior com = (transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default);
        return new MxDataReader(cmd.ExecuteReader(com));
      }
      catch (Exception ex)
      {
        if (transaction == null)
            DataHelper.CloseConnection(conn);
        if (DataHelper.HandleException(ex)) throw;
      }
      // Null is returned only after a swallowed exception; a missing id still yields an empty
      // reader.
      return null;
    }
    public static IDataReader SelectLiveLinkMapping_Reader(long? liveLinkMappingId)
    {
      return SelectLiveLinkMapping_Reader(liveLinkMappingId,null);
    }

  }
}
