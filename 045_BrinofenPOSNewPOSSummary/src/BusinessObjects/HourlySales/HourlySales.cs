namespace Brinofen.POS.NewPOSSummary.BusinessObjects.HourlySales
{
	#pragma warning disable 1591

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
	public class Response {
    
		private ResponseProductInfo[] productTableField;
    
		private ResponseSegment[] dayPartitioningField;
    
		private StoreTotalSales[] storeTotalField;
    
		private ResponsePOD[] pODField;
    
		private ResponsePOS[] pOSField;
    
		private ResponsePOS1[] orderTakersField;
    
		private string npVersionField;
    
		private string creationDateField;
    
		private string storeIdField;
    
		private string storeNameField;
    
		private string requestDataTypeField;
    
		private string requestReportField;
    
		private string requestPODField;
    
		private string requestPOSListField;
    
		private string requestDateField;
    
		private string requestTimeField;
    
		private string openingDateField;
    
		private string openingTimeField;
    
		private string closingDateField;
    
		private string closingTimeField;
    
		private string uTCOffsetField;
    
		public Response() {
			this.requestDataTypeField = "HOURLYSALES";
			this.requestReportField = "HOURLYSALES";
		}
    
		[System.Xml.Serialization.XmlArrayItemAttribute("ProductInfo", IsNullable=false)]
		public ResponseProductInfo[] ProductTable {
			get {
				return this.productTableField;
			}
			set {
				this.productTableField = value;
			}
		}
    
		[System.Xml.Serialization.XmlArrayItemAttribute("Segment", IsNullable=false)]
		public ResponseSegment[] DayPartitioning {
			get {
				return this.dayPartitioningField;
			}
			set {
				this.dayPartitioningField = value;
			}
		}
    
		[System.Xml.Serialization.XmlArrayItemAttribute("Sales", IsNullable=false)]
		public StoreTotalSales[] StoreTotal {
			get {
				return this.storeTotalField;
			}
			set {
				this.storeTotalField = value;
			}
		}
    
		[System.Xml.Serialization.XmlElementAttribute("POD")]
		public ResponsePOD[] POD {
			get {
				return this.pODField;
			}
			set {
				this.pODField = value;
			}
		}
    
		[System.Xml.Serialization.XmlElementAttribute("POS")]
		public ResponsePOS[] POS {
			get {
				return this.pOSField;
			}
			set {
				this.pOSField = value;
			}
		}
    
		[System.Xml.Serialization.XmlArrayItemAttribute("POS", IsNullable=false)]
		public ResponsePOS1[] OrderTakers {
			get {
				return this.orderTakersField;
			}
			set {
				this.orderTakersField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string npVersion {
			get {
				return this.npVersionField;
			}
			set {
				this.npVersionField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string creationDate {
			get {
				return this.creationDateField;
			}
			set {
				this.creationDateField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string storeId {
			get {
				return this.storeIdField;
			}
			set {
				this.storeIdField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string storeName {
			get {
				return this.storeNameField;
			}
			set {
				this.storeNameField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string requestDataType {
			get {
				return this.requestDataTypeField;
			}
			set {
				this.requestDataTypeField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string requestReport {
			get {
				return this.requestReportField;
			}
			set {
				this.requestReportField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string requestPOD {
			get {
				return this.requestPODField;
			}
			set {
				this.requestPODField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string requestPOSList {
			get {
				return this.requestPOSListField;
			}
			set {
				this.requestPOSListField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string requestDate {
			get {
				return this.requestDateField;
			}
			set {
				this.requestDateField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string requestTime {
			get {
				return this.requestTimeField;
			}
			set {
				this.requestTimeField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string openingDate {
			get {
				return this.openingDateField;
			}
			set {
				this.openingDateField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string openingTime {
			get {
				return this.openingTimeField;
			}
			set {
				this.openingTimeField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string closingDate {
			get {
				return this.closingDateField;
			}
			set {
				this.closingDateField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string closingTime {
			get {
				return this.closingTimeField;
			}
			set {
				this.closingTimeField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string UTCOffset {
			get {
				return this.uTCOffsetField;
			}
			set {
				this.uTCOffsetField = value;
			}
		}
	}
    
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class ResponseProductInfo {
    
		private string idField;
    
		private string nameField;
    
		private string familyGroupField;
    
		private string classField;
    
		private string departmentField;
    
		private string classDepartmentField;
    
		private string subClassDepartmentField;
    
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		public string id {
			get {
				return this.idField;
			}
			set {
				this.idField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string name {
			get {
				return this.nameField;
			}
			set {
				this.nameField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string familyGroup {
			get {
				return this.familyGroupField;
			}
			set {
				this.familyGroupField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string @class {
			get {
				return this.classField;
			}
			set {
				this.classField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string department {
			get {
				return this.departmentField;
			}
			set {
				this.departmentField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string classDepartment {
			get {
				return this.classDepartmentField;
			}
			set {
				this.classDepartmentField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string subClassDepartment {
			get {
				return this.subClassDepartmentField;
			}
			set {
				this.subClassDepartmentField = value;
			}
		}
	}
    
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class ResponseSegment {
    
		private string idField;
    
		private string begTimeField;
    
		private string endTimeField;
    
		private string dayOffsetField;
    
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		public string id {
			get {
				return this.idField;
			}
			set {
				this.idField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string begTime {
			get {
				return this.begTimeField;
			}
			set {
				this.begTimeField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string endTime {
			get {
				return this.endTimeField;
			}
			set {
				this.endTimeField = value;
			}
		}
    
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		public string dayOffset {
			get {
				return this.dayOffsetField;
			}
			set {
				this.dayOffsetField = value;
			}
		}
	}

	#pragma warning restore 1591
}
