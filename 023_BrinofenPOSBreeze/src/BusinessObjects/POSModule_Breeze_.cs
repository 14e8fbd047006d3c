/*
 * Provides eight typed collections of point-of-sale records, each built the same way on
 * ValidatableList. A list is filled either from an existing sequence or by reading every row of an
 * IDataReader, with each row turned into one element by that element's reader constructor. Once
 * filled, a list can be returned as a plain list of EntityBase entries, or wrapped in an
 * MxBusinessObjectDataReader that pairs the list with the element type's own property information.
 * The classes share no state, and each instance holds only its own elements.
 */
using System;
using System.Data;
using Brinofen.Common.Collections;
using Brinofen.POS.Breeze.BusinessObjects;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
      /// <summary>
      /// Serializing an instance also requires its element objects to be serializable.
      /// </summary>
      [Serializable()]
	public class OpEnteredTotalsList : ValidatableList<OpEnteredTotals>
	{
		#region Class Constructors

		public OpEnteredTotalsList() :base() { }

		public OpEnteredTotalsList(System.Collections.Generic.IEnumerable<OpEnteredTotals> collection) : base(collection) { }

		/// <summary>
		/// Reads forward from the reader's current position and adds one element per row until Read
		/// returns false, so an empty result set gives an empty list. The reader is closed
		/// afterwards only when closeAfterRead is true and it is still open. Callers that pass
		/// false keep ownership of the reader and must close it themselves, for example after
		/// moving on to a further result set.
		/// </summary>
		public OpEnteredTotalsList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new OpEnteredTotals(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		/// <summary>
		/// Always closes the reader once every row has been read, by passing true to the
		/// two-argument constructor.
		/// </summary>
		public OpEnteredTotalsList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		/// <summary>
		/// Copies the current elements into a new list, so adding to or removing from the returned
		/// list leaves this collection unchanged, while the element objects themselves are shared
		/// between the two.
		/// </summary>
		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		/// <summary>
		/// Passes this list itself, not a copy, to the new reader, together with the property
		/// information that OpEnteredTotals supplies statically.
		/// </summary>
		public MxBusinessObjectDataReader<OpEnteredTotals> CreateReader()
		{
			return new MxBusinessObjectDataReader<OpEnteredTotals>(this, OpEnteredTotals.ReaderPropertyInformation());
		}

		#endregion


	}

      /// <summary>
      /// Follows the same pattern as OpEnteredTotalsList, but holds EndDay elements.
      /// </summary>
      [Serializable()]
	public class EndDayList : ValidatableList<EndDay>
	{
		#region Class Constructors

		public EndDayList() :base() { }

		public EndDayList(System.Collections.Generic.IEnumerable<EndDay> collection) : base(collection) { }

		/// <summary>
		/// Each row becomes one EndDay, and the reader stays open unless closeAfterRead is true.
		/// </summary>
		public EndDayList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new EndDay(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		public EndDayList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		public MxBusinessObjectDataReader<EndDay> CreateReader()
		{
			return new MxBusinessObjectDataReader<EndDay>(this, EndDay.ReaderPropertyInformation());
		}

		#endregion


	}

      /// <summary>
      /// Collection of PayOut records, built and exported the same way as the lists above.
      /// </summary>
      [Serializable()]
	public class PayOutList : ValidatableList<PayOut>
	{
		#region Class Constructors

		public PayOutList() :base() { }

		public PayOutList(System.Collections.Generic.IEnumerable<PayOut> collection) : base(collection) { }

		public PayOutList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new PayOut(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		public PayOutList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		/// <summary>
		/// The reader's property information comes from the PayOut type rather than from the list
		/// instance.
		/// </summary>
		public MxBusinessObjectDataReader<PayOut> CreateReader()
		{
			return new MxBusinessObjectDataReader<PayOut>(this, PayOut.ReaderPropertyInformation());
		}

		#endregion


	}

      /// <summary>
      /// Collection of PayIn records with the same constructors and export methods as PayOutList.
      /// </summary>
      [Serializable()]
	public class PayInList : ValidatableList<PayIn>
	{
		#region Class Constructors

		public PayInList() :base() { }

		public PayInList(System.Collections.Generic.IEnumerable<PayIn> collection) : base(collection) { }

		/// <summary>
		/// An empty reader leaves the list empty, but it is still closed when closeAfterRead is
		/// true.
		/// </summary>
		public PayInList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new PayIn(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		public PayInList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		public MxBusinessObjectDataReader<PayIn> CreateReader()
		{
			return new MxBusinessObjectDataReader<PayIn>(this, PayIn.ReaderPropertyInformation());
		}

		#endregion

	}

      /// <summary>
      /// Collection of EndShift records, filled from a sequence or a reader like the others.
      /// </summary>
      [Serializable()]
	public class EndShiftList : ValidatableList<EndShift>
	{
		#region Class Constructors

		public EndShiftList() :base() { }

		public EndShiftList(System.Collections.Generic.IEnumerable<EndShift> collection) : base(collection) { }

		public EndShiftList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new EndShift(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		/// <summary>
		/// Closes the reader after reading by delegating with closeAfterRead set to true.
		/// </summary>
		public EndShiftList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		public MxBusinessObjectDataReader<EndShift> CreateReader()
		{
			return new MxBusinessObjectDataReader<EndShift>(this, EndShift.ReaderPropertyInformation());
		}

		#endregion


	}

      /// <summary>
      /// Collection of StartShift records, mirroring EndShiftList.
      /// </summary>
      [Serializable()]
	public class StartShiftList : ValidatableList<StartShift>
	{
		#region Class Constructors

		public StartShiftList() :base() { }

		public StartShiftList(System.Collections.Generic.IEnumerable<StartShift> collection) : base(collection) { }

		/// <summary>
		/// Adds the rows in the order the reader returns them, so the list order matches the query
		/// order.
		/// </summary>
		public StartShiftList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new StartShift(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		public StartShiftList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		public MxBusinessObjectDataReader<StartShift> CreateReader()
		{
			return new MxBusinessObjectDataReader<StartShift>(this, StartShift.ReaderPropertyInformation());
		}

		#endregion

	}

      /// <summary>
      /// Collection of TankDips records following the shared list pattern.
      /// </summary>
      [Serializable()]
	public class TankDipsList : ValidatableList<TankDips>
	{
		#region Class Constructors

		public TankDipsList() :base() { }

		public TankDipsList(System.Collections.Generic.IEnumerable<TankDips> collection) : base(collection) { }

		public TankDipsList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new TankDips(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		public TankDipsList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		/// <summary>
		/// The reader wraps this live list with the property information from TankDips.
		/// </summary>
		public MxBusinessObjectDataReader<TankDips> CreateReader()
		{
			return new MxBusinessObjectDataReader<TankDips>(this, TankDips.ReaderPropertyInformation());
		}

		#endregion

	}

      /// <summary>
      /// Collection of FuelDelivery records, the last of the eight typed lists.
      /// </summary>
      [Serializable()]
	public class FuelDeliveryList : ValidatableList<FuelDelivery>
	{
		#region Class Constructors

		public FuelDeliveryList() :base() { }

		public FuelDeliveryList(System.Collections.Generic.IEnumerable<FuelDelivery> collection) : base(collection) { }

		/// <summary>
		/// Each FuelDelivery is built from the current row before the next Read call moves the
		/// reader on.
		/// </summary>
		public FuelDeliveryList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
				this.Add(new FuelDelivery(reader, false));

			if(!reader.IsClosed && closeAfterRead)
				reader.Close();
		}

		public FuelDeliveryList(IDataReader reader) : this(reader, true) { }

		#endregion

		#region Class Methods

		public System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase> ToBusinessObjectList()
		{
			return new System.Collections.Generic.List<Brinofen.Common.Domain.EntityBase>(this.ToArray());
		}

		/// <summary>
		/// Uses the property information from FuelDelivery, the element type, to shape the returned
		/// reader.
		/// </summary>
		public MxBusinessObjectDataReader<FuelDelivery> CreateReader()
		{
			return new MxBusinessObjectDataReader<FuelDelivery>(this, FuelDelivery.ReaderPropertyInformation());
		}

		#endregion

	}

}
