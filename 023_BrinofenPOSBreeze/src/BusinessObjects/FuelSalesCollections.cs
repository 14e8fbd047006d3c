/*
 * Defines two lists with the same shape, PumpTestList and NewMetersList, each a ValidatableList of
 * one entity type. Both load every remaining row of an IDataReader and can be copied into a
 * List<EntityBase>. Both can also be wrapped back into a data reader that uses the entity's reader
 * property list.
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
  public class PumpTestList : ValidatableList<PumpTest>
  {
    public PumpTestList() : base() {}
    
    public PumpTestList(IEnumerable<PumpTest> collection) : base(collection) {}
    
    public PumpTestList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        // Each entity is told not to close the reader so the loop can go on. The reader is closed
        // once afterwards, only when requested and still open.
        Add(new PumpTest(reader, false));
      }
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public PumpTestList(IDataReader reader): this(reader, true) {}
    
    public List<EntityBase> ToBusinessObjectList()
    {
      // Builds a new list typed as EntityBase over the same entities, so adding or removing items
      // in one list does not change the other.
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<PumpTest> CreateReader()
    {
      return new MxBusinessObjectDataReader<PumpTest>(this, PumpTest.ReaderPropertyInformation());
    }
  }
  
  [Serializable]
  public class NewMetersList : ValidatableList<NewMeters>
  {
    public NewMetersList() : base() {}
    
    public NewMetersList(IEnumerable<NewMeters> collection) : base(collection) {}
    
    public NewMetersList(IDataReader reader, bool closeAfterRead)
    {
      while(reader.Read())
      {
        Add(new NewMeters(reader, false));
      }
      if(!reader.IsClosed && closeAfterRead)
      {
        reader.Close();
      }        
    }
    public NewMetersList(IDataReader reader): this(reader, true) {}
    
    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    public MxBusinessObjectDataReader<NewMeters> CreateReader()
    {
      // The wrapper reads the list's entities through the property list from
      // NewMeters.ReaderPropertyInformation.
      return new MxBusinessObjectDataReader<NewMeters>(this, NewMeters.ReaderPropertyInformation());
    }
  }
}
