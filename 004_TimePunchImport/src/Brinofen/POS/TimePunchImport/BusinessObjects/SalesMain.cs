/*
 * Holds one parsed time-punch line: the punch subtype code, the combined date and time, the
 * employee number and the entity it is imported for, plus a record type that starts as "T".
 */
using System;
using System.Xml.Schema;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using System.Data.SqlClient;
using RENVATEC.Utilities;

namespace Brinofen.POS.TimePunchImport.BusinessObjects
{
		public class SalesMain
		{
			#region Fields

			/// <summary>
			/// The duplicate count query in SalesMainRepository hardcodes RecordType='T', so only
			/// punches left at this default are matched as existing rows.
			/// </summary>
			private string recordType = "T";

			private int clerkId;

			private string recordSubType;

			private DateTime pollDate;

			private int entityId;

			public string RecordType
			{
				get { return recordType; }
				set { recordType = value; }
			}

			public int ClerkId
			{
				get { return clerkId; }
				set { clerkId = value; }
			}

			public string RecordSubType
			{
				get { return recordSubType; }
				set { recordSubType = value; }
			}

			public DateTime PollDate
			{
				get { return pollDate; }
				set { pollDate = value; }
			}

			public int EntityId
			{
				get { return entityId; }
				set { entityId = value; }
			}
			#endregion
		}
}
