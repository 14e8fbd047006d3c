namespace Brinofen.POS.RPOS.SumToThirdParty
{
	using System;
	using System.Xml.Serialization;
	using RENVATEC.Utilities;
	using Brinofen.BusinessObjects.LiveLink;
	using Brinofen.Services.LiveLink;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class RadiantDocumentLaborPunchPunch {
		[NonSerialized]
		private static int _entityId;
    public int EntityId
    {
      get
      {
        if (_entityId != 0)
          return _entityId;
        return Brinofen.Services.LiveLink.StoreInfoService.GetEntityId();
      }
      set
      {
        _entityId = value;
      }
    }
    private DateTime PunchTime
    {
      get
      {
        return DateTime.Parse(this.PunchTimestamp);
      }
    }
    private long ReferenceID
    {
      get
      {
        return long.Parse(this.PunchReference);
      }
    }
    private int ClerkID
    {
      get
      {
        return int.Parse(this.EmployeeId);
      }
    }
    private string ClerkName
    {
      get
      {
        return RPOSHelper.GetUserName(this.EmployeeId);
      }
    }

    public void ProcessPunch()
    {
      string recordSubType;
      string subTypeDescription = this.PunchType;
      switch (this.PunchType)
      {
        case "ClockIn":
          recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockIn);
          break;
        case "ClockOut":
          recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockOut);
          break;
        case "BreakOut":
          recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.BreakOut);
          break;
        case "BreakIn":
          recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.BreakIn);
          break;
        case "MealOut":
          recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.MealOut);
          break;
        case "MealIn":
          recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.MealIn);
          break;
        default:
          recordSubType = "Undefined";
          subTypeDescription = "Undefined Punch type " + this.PunchType;
          break;
      }
      if (SalesMainService.CheckExists(this.EntityId, this.PunchTime.ToString("yyyy-MM-dd HH:mm:ss"), this.ReferenceID, EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.POSClockin), recordSubType))
        return;
      SalesList entity = new SalesList();
      entity.AddSalesRecord(new Sales()
      {
        RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.POSClockin),
        TransactionID = this.ReferenceID,
        RecordSubType = recordSubType,
        EntityID = this.EntityId,
        RegisterID = 0,
        PollDate = this.PunchTime.ToString("yyyy-MM-dd HH:mm:ss"),
        PollCount = 0.0,
        PollAmount = Decimal.Zero,
        ClerkID = this.ClerkID,
        ClerkName = this.ClerkName,
        CustomerID = string.Empty,
        Synced = 0,
        PLUCodeID = 0L,
        PLUCode = string.Empty,
        SequenceNo = -1,
        Flag = 0,
        ApplyTax = 0,
        ItemTax = Decimal.Zero,
        PriceLevel = string.Empty,
        DateAdded = DateTime.Now,
        SubTypeDescription = subTypeDescription,
        POSTransactionID = this.ReferenceID,
        TransactionVersion = 0,
        SyncToken = null,
        ParentId = 0L,
        BusinessDay = this.PunchTime.Date
      });
      RPOSHelper.Submit(entity);
    }

		private string punchReferenceField;
		
		private string employeeIdField;
		
		private string employeeLastNameField;
		
		private string employeeFirstNameField;
		
		private string punchTypeField;
		
		private string punchTimestampField;
		
		private string jobIdField;
		
		private string jobNameField;
		
		private string overrideCodeField;
		
		private string overrideEmployeeIdField;
		
		private string overrideEmployeeNameField;
		
		private string scheduleValidationPerformedField;
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string PunchReference {
			get {
				return this.punchReferenceField;
			}
			set {
				this.punchReferenceField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EmployeeId {
			get {
				return this.employeeIdField;
			}
			set {
				this.employeeIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EmployeeLastName {
			get {
				return this.employeeLastNameField;
			}
			set {
				this.employeeLastNameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EmployeeFirstName {
			get {
				return this.employeeFirstNameField;
			}
			set {
				this.employeeFirstNameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string PunchType {
			get {
				return this.punchTypeField;
			}
			set {
				this.punchTypeField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string PunchTimestamp {
			get {
				return this.punchTimestampField;
			}
			set {
				this.punchTimestampField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string JobId {
			get {
				return this.jobIdField;
			}
			set {
				this.jobIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string JobName {
			get {
				return this.jobNameField;
			}
			set {
				this.jobNameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string OverrideCode {
			get {
				return this.overrideCodeField;
			}
			set {
				this.overrideCodeField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string OverrideEmployeeId {
			get {
				return this.overrideEmployeeIdField;
			}
			set {
				this.overrideEmployeeIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string OverrideEmployeeName {
			get {
				return this.overrideEmployeeNameField;
			}
			set {
				this.overrideEmployeeNameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ScheduleValidationPerformed {
			get {
				return this.scheduleValidationPerformedField;
			}
			set {
				this.scheduleValidationPerformedField = value;
			}
		}
	}
}
