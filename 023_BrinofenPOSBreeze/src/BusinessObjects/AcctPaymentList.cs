/*
 * A ValidatableList of AcctPayment that can be filled from every remaining row of an IDataReader,
 * copied into a plain List<EntityBase>, or exposed again as a data reader over its entities.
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
  public class AcctPaymentList : ValidatableList<AcctPayment>
  {
    public AcctPaymentList() : base() {}
    
    public AcctPaymentList(IEnumerable<AcctPayment> collection) : base(collection) {}
    
    public AcctPaymentList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        // Passing false stops each entity from closing the reader after its own row, which would
        // end the loop. An empty result leaves the list empty.
        Add(new AcctPayment(reader, false));
      }
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public AcctPaymentList(IDataReader reader): this(reader, true) {}
    
    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<AcctPayment> CreateReader()
    {
      return new MxBusinessObjectDataReader<AcctPayment>(this, AcctPayment.ReaderPropertyInformation());
    }
  }
}
