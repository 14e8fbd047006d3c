/*
 * Holds NoSale entities, loading one per remaining row of an IDataReader, and converts them to an
 * EntityBase list or back into a data reader.
 */
namespace Brinofen.POS.Breeze.BusinessObjects
{
  using System;
  using System.Data;
  using System.Collections;
  using System.Collections.Generic;
  using System.Xml.Serialization;
  using Brinofen.Common;
  using Brinofen.Common.Domain;
  using Brinofen.Common.Collections;
  using Brinofen.Common.Data;
  using RENVATEC.Utilities;

  [Serializable]
  public class NoSaleList : ValidatableList<NoSale>
  {
    public NoSaleList() : base() {}

    public NoSaleList(IEnumerable<NoSale> collection) : base(collection) {}

    public NoSaleList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        Add(new NoSale(reader, false));
      }
      // The reader is closed once after the loop, only when closeAfterRead is true and it is not
      // already closed. The one-argument constructor asks for closing.
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public NoSaleList(IDataReader reader): this(reader, true) {}

    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<NoSale> CreateReader()
    {
      return new MxBusinessObjectDataReader<NoSale>(this, NoSale.ReaderPropertyInformation());
    }
  }
}
