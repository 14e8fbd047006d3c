using System;
using System.Xml.Serialization;

namespace Brinofen.Common.POSixml {
    /// <summary>
    /// Lookup tables of a store that SalesStoreData reads as NAME_* elements. GRAT and TAX hold the
    /// INDEX, NAME and CODE attributes that GetGratuity and GetTaxType use; the other elements are
    /// read but not used by the import.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class SalesStoreDataNAME_GRAT {
        [XmlAttribute]
        public short INDEX { get; set; }

        [XmlAttribute]
        public string NAME { get; set; }

        [XmlAttribute]
        public string CODE { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class SalesStoreDataNAME_TAX {
        [XmlAttribute]
        public short INDEX { get; set; }

        [XmlAttribute]
        public string NAME { get; set; }

        [XmlAttribute]
        public string CODE { get; set; }
    }

    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_OTHR { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_PAID { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_PRTR { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_RACE { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_SCAT { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_SHFT { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_TERM { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_TRSN { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_UTYP { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataNAME_SRCH { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataCategorySales { }
    [Serializable] [XmlType(AnonymousType = true)] public class SalesStoreDataMenu_Items { }
}
