namespace Brinofen.ARTS
{
    using System;

    /// <summary>
    /// The FoodService DestinationType names of a POSLog retail transaction. The values are the
    /// POS service type codes written to the header row's Flag (the same codes as the other
    /// imports' SalesServiceType: CarryOut 0, PickUp 1, Delivery 2, EatIn 3, DriveThru 4,
    /// Catering 5, FullService 12, AltTaxJurisdiction 13).
    /// </summary>
    public enum ArtsDestinationTypes
    {
        TakeOut = 0,
        PickUp = 1,
        Delivery = 2,
        EatIn = 3,
        DriveThru = 4,
        Catering = 5,
        FullService = 12,
        AltTaxJurisdiction = 13
    }

    public enum ArtsTenderTypeCode
    {
        Cash
    }

    public enum TransactionStatus
    {
        Canceled,
        PostVoided
    }

    /// <summary>
    /// The kinds of detail record that ARTSTransactionRecords builds from a line item.
    /// </summary>
    public enum TransactionDetailType
    {
        Item,
        Combo,
        Condiment,
        SaleOfGiftCard,
        TransactionDiscount,
        ItemDiscount,
        Tax,
        Tender,
        TransactionRounding,
        TransactionSupplementaryRecord
    }

    public static class ArtsEnums
    {
        /// <summary>
        /// Maps a transaction to its POS service type. The mappings text reads
        /// "DestinationType=POS service type text;..." (for example "TakeOut=CARRY OUT;EatIn=EAT IN").
        /// When the transaction's own POS service type text is one of the mapped texts (in any
        /// case), its destination type is used; otherwise the FoodService destination type is.
        /// </summary>
        public static ArtsDestinationTypes MapToPosServiceType(ArtsDestinationTypes destinationType, string posServiceType, string serviceTypeMappings)
        {
            if (string.IsNullOrEmpty(posServiceType) || string.IsNullOrEmpty(serviceTypeMappings))
                return destinationType;

            foreach (var mapping in serviceTypeMappings.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var pair = mapping.Split(new[] { '=' }, 2);
                ArtsDestinationTypes mapped;
                if (pair.Length == 2
                    && string.Equals(pair[1].Trim(), posServiceType.Trim(), StringComparison.OrdinalIgnoreCase)
                    && Enum.TryParse(pair[0].Trim(), true, out mapped))
                {
                    return mapped;
                }
            }
            return destinationType;
        }
    }
}
