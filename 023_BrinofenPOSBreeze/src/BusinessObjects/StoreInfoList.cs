/*
 * Holds StoreInfo entities in a ValidatableList filled from every remaining row of an IDataReader.
 * The list can be copied to an EntityBase list or viewed as a data reader built from
 * StoreInfo.ReaderPropertyInformation.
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
  public class StoreInfoList : ValidatableList<StoreInfo>
  {
    public StoreInfoList() : base() {}
    
    public StoreInfoList(IEnumerable<StoreInfo> collection) : base(collection) {}
    
    public StoreInfoList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        Add(new StoreInfo(reader, false));
      }
      // Closing happens once after the loop and is skipped if the reader is already closed.
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public StoreInfoList(IDataReader reader): this(reader, true) {}
    
    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<StoreInfo> CreateReader()
    {
      return new MxBusinessObjectDataReader<StoreInfo>(this, StoreInfo.ReaderPropertyInformation());
    }
  }
}
