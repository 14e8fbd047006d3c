namespace Brinofen.POS.NewPOSSOS.BusinessObject {

    /// <summary>
    /// The CODUsage element of a ServiceTime; the import reads none of its values.
    /// </summary>
    public partial class ServiceTimeCODUsage {
    }
}
