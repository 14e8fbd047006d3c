/*
 * A ValidatableList of Payments filled from each remaining IDataReader row, with conversions to a
 * List<EntityBase> and to a data reader over the list.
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
  public class PaymentsList : ValidatableList<Payments>
  {
    public PaymentsList() : base() {}
    
    public PaymentsList(IEnumerable<Payments> collection) : base(collection) {}
    
    public PaymentsList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        // Each Payments is built from the current row with closing disabled, so the reader stays
        // usable for the next Read.
        Add(new Payments(reader, false));
      }
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public PaymentsList(IDataReader reader): this(reader, true) {}
    
    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<Payments> CreateReader()
    {
      return new MxBusinessObjectDataReader<Payments>(this, Payments.ReaderPropertyInformation());
    }
  }
}
