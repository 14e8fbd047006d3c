namespace Brinofen.POS.NewPOSSOS.BusinessObject {
    using System.Xml.Serialization;


    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class ServiceTime {
        
        private ServiceTimeProductionTime productionTimeField;
        
        private ServiceTimeCODUsage cODUsageField;
        
        private string orderKeyField;
        
        private string segmentIdField;
        
        private string tcField;
        
        private string carsField;
        
        private string itemsCountField;
        
        private string totalTimeField;
        
        private string untilStoreField;
        
        private string untilTotalField;
        
        private string untilServeField;
        
        private string untilCloseDrawerField;
        
        private string untilPayField;
        
        private string untilRecallField;
        
        private string untilServeSinceStartField;
        
        private string tcOverTotalDTField;
        
        private string tcOverTotalFCField;
        
        private string tcOverTotalMFYField;
        
        private string tcOverPresentationPresetField;
        
        private string tcOverTotalPresetField;
        
        private decimal totalAmountField;
        
        private bool totalAmountFieldSpecified;
        
        private string tcWorkOverTotalField;
        
        private string tcWorkOverTotalMFYField;
        
        private string tcWorkOverTotalFCField;
        
        private string tcWorkOverTotalDTField;
        
        private string tcOverStorePresetField;
        
        private string untilDeliverField;
        
        private string untilPreparedField;

        /// <remarks/>
        public ServiceTimeProductionTime ProductionTime {
            get {
                return this.productionTimeField;
            }
            set {
                this.productionTimeField = value;
            }
        }
        
        /// <remarks/>
        public ServiceTimeCODUsage CODUsage {
            get {
                return this.cODUsageField;
            }
            set {
                this.cODUsageField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string orderKey {
            get {
                return this.orderKeyField;
            }
            set {
                this.orderKeyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string segmentId {
            get {
                return this.segmentIdField;
            }
            set {
                this.segmentIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tc {
            get {
                return this.tcField;
            }
            set {
                this.tcField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string cars {
            get {
                return this.carsField;
            }
            set {
                this.carsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string itemsCount {
            get {
                return this.itemsCountField;
            }
            set {
                this.itemsCountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string totalTime {
            get {
                return this.totalTimeField;
            }
            set {
                this.totalTimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilStore {
            get {
                return this.untilStoreField;
            }
            set {
                this.untilStoreField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilTotal {
            get {
                return this.untilTotalField;
            }
            set {
                this.untilTotalField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilServe {
            get {
                return this.untilServeField;
            }
            set {
                this.untilServeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilCloseDrawer {
            get {
                return this.untilCloseDrawerField;
            }
            set {
                this.untilCloseDrawerField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilPay {
            get {
                return this.untilPayField;
            }
            set {
                this.untilPayField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilRecall {
            get {
                return this.untilRecallField;
            }
            set {
                this.untilRecallField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilServeSinceStart {
            get {
                return this.untilServeSinceStartField;
            }
            set {
                this.untilServeSinceStartField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalDT {
            get {
                return this.tcOverTotalDTField;
            }
            set {
                this.tcOverTotalDTField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalFC {
            get {
                return this.tcOverTotalFCField;
            }
            set {
                this.tcOverTotalFCField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalMFY {
            get {
                return this.tcOverTotalMFYField;
            }
            set {
                this.tcOverTotalMFYField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverPresentationPreset {
            get {
                return this.tcOverPresentationPresetField;
            }
            set {
                this.tcOverPresentationPresetField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalPreset {
            get {
                return this.tcOverTotalPresetField;
            }
            set {
                this.tcOverTotalPresetField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal totalAmount {
            get {
                return this.totalAmountField;
            }
            set {
                this.totalAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool totalAmountSpecified {
            get {
                return this.totalAmountFieldSpecified;
            }
            set {
                this.totalAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcWorkOverTotal {
            get {
                return this.tcWorkOverTotalField;
            }
            set {
                this.tcWorkOverTotalField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcWorkOverTotalMFY {
            get {
                return this.tcWorkOverTotalMFYField;
            }
            set {
                this.tcWorkOverTotalMFYField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcWorkOverTotalFC {
            get {
                return this.tcWorkOverTotalFCField;
            }
            set {
                this.tcWorkOverTotalFCField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcWorkOverTotalDT {
            get {
                return this.tcWorkOverTotalDTField;
            }
            set {
                this.tcWorkOverTotalDTField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverStorePreset {
            get {
                return this.tcOverStorePresetField;
            }
            set {
                this.tcOverStorePresetField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilDeliver {
            get {
                return this.untilDeliverField;
            }
            set {
                this.untilDeliverField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string untilPrepared {
            get {
                return this.untilPreparedField;
            }
            set {
                this.untilPreparedField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class ServiceTimeProductionTime {

        private string tcUnder25Field;

        private string tcOver50Field;

        private string tcHeldField;

        private string heldTimeField;

        private string tcWorkOver50Field;

        private string tcOverCashPresentationPresetField;

        private string tcOverTotalTimeMFYField;

        private string tcOverTotalTimeDTField;

        private string tcOverTotalTimeFCField;

        private string tcOverTotalTimeCBBField;

        private string tcOverPresentationTimeMFYField;

        private string tcOverPresentationTimeDTField;

        private string tcOverPresentationTimeFCField;

        private string tcOverPresentationTimeCBBField;

        private string undoTimeField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcUnder25 {
            get {
                return this.tcUnder25Field;
            }
            set {
                this.tcUnder25Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOver50 {
            get {
                return this.tcOver50Field;
            }
            set {
                this.tcOver50Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcHeld {
            get {
                return this.tcHeldField;
            }
            set {
                this.tcHeldField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string heldTime {
            get {
                return this.heldTimeField;
            }
            set {
                this.heldTimeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcWorkOver50 {
            get {
                return this.tcWorkOver50Field;
            }
            set {
                this.tcWorkOver50Field = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverCashPresentationPreset {
            get {
                return this.tcOverCashPresentationPresetField;
            }
            set {
                this.tcOverCashPresentationPresetField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalTimeMFY {
            get {
                return this.tcOverTotalTimeMFYField;
            }
            set {
                this.tcOverTotalTimeMFYField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalTimeDT {
            get {
                return this.tcOverTotalTimeDTField;
            }
            set {
                this.tcOverTotalTimeDTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalTimeFC {
            get {
                return this.tcOverTotalTimeFCField;
            }
            set {
                this.tcOverTotalTimeFCField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverTotalTimeCBB {
            get {
                return this.tcOverTotalTimeCBBField;
            }
            set {
                this.tcOverTotalTimeCBBField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverPresentationTimeMFY {
            get {
                return this.tcOverPresentationTimeMFYField;
            }
            set {
                this.tcOverPresentationTimeMFYField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverPresentationTimeDT {
            get {
                return this.tcOverPresentationTimeDTField;
            }
            set {
                this.tcOverPresentationTimeDTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverPresentationTimeFC {
            get {
                return this.tcOverPresentationTimeFCField;
            }
            set {
                this.tcOverPresentationTimeFCField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string tcOverPresentationTimeCBB {
            get {
                return this.tcOverPresentationTimeCBBField;
            }
            set {
                this.tcOverPresentationTimeCBBField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string undoTime {
            get {
                return this.undoTimeField;
            }
            set {
                this.undoTimeField = value;
            }
        }
    }
}
