/*
 * Holds Voids entities. The reader constructor adds one per row until Read returns false, and the
 * list can be copied as EntityBase or wrapped in a data reader.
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
  public class VoidsList : ValidatableList<Voids>
  {
    public VoidsList() : base() {}
    
    public VoidsList(IEnumerable<Voids> collection) : base(collection) {}
    
    public VoidsList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        // Closing is disabled for each row so the shared reader survives the loop. The list itself
        // closes it afterwards when asked.
        Add(new Voids(reader, false));
      }
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public VoidsList(IDataReader reader): this(reader, true) {}
    
    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<Voids> CreateReader()
    {
      return new MxBusinessObjectDataReader<Voids>(this, Voids.ReaderPropertyInformation());
    }
  }
}
