using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_SetSMState
    {

        private EventTRX_SetSMStatePOSState pOSStateField;

        private string crewIdField;

        private string crewNameField;

        private string crewSecurityLevelField;

        private string loginTimeField;

        private string logoutTimeField;

        private decimal initialFloatField;

        private EventTRX_SetSMStatePODId pODIdField;

        public EventTRX_SetSMStatePOSState POSState
        {
            get
            {
                return this.pOSStateField;
            }
            set
            {
                this.pOSStateField = value;
            }
        }

        [XmlElement(DataType = "integer")]
        public string CrewId
        {
            get
            {
                return this.crewIdField;
            }
            set
            {
                this.crewIdField = value;
            }
        }

        public string CrewName
        {
            get
            {
                return this.crewNameField;
            }
            set
            {
                this.crewNameField = value;
            }
        }

        [XmlElement(DataType = "integer")]
        public string CrewSecurityLevel
        {
            get
            {
                return this.crewSecurityLevelField;
            }
            set
            {
                this.crewSecurityLevelField = value;
            }
        }

        public string LoginTime
        {
            get
            {
                return this.loginTimeField;
            }
            set
            {
                this.loginTimeField = value;
            }
        }

        public string LogoutTime
        {
            get
            {
                return this.logoutTimeField;
            }
            set
            {
                this.logoutTimeField = value;
            }
        }

        public decimal InitialFloat
        {
            get
            {
                return this.initialFloatField;
            }
            set
            {
                this.initialFloatField = value;
            }
        }

        [XmlAttribute()]
        public EventTRX_SetSMStatePODId PODId
        {
            get
            {
                return this.pODIdField;
            }
            set
            {
                this.pODIdField = value;
            }
        }
    }
}
