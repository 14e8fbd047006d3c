namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// The type of a LiveLinkMapping row (code to name); the member name is the stored text
    /// (061 RPOS saves and reads mappings through LiveLinkMappingService).
    /// </summary>
    public enum MappingType
    {
        Product,
        Discount,
        Coupon,
        Tax,
        Tender,
        ItemCategory,
        Promo
    }
}
