using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Brinofen.POS.Radiant
{
    [XmlRoot(Namespace = "", IsNullable = false)]
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class TransactionExport
    {
        private TransactionExportTransaction[] transactionField;
        private int versionField;

        public TransactionExport()
        {
        }

        public TransactionExport(int version)
        {
            versionField = version;
        }

        [XmlElement("Transaction", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public TransactionExportTransaction[] Transaction
        {
            get { return transactionField; }
            set { transactionField = value; }
        }

        [XmlAttribute]
        public int Version
        {
            get { return versionField; }
            set { versionField = value; }
        }
    }
}
