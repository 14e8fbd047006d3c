/*
 * Declares a two-member discount enum with fixed values 0 and 1.
 */
namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    public enum BIRDiscountType {
        PWD = 0,
        SCD = 1,
    }
}
