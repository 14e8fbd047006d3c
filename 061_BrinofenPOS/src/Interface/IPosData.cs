namespace Brinofen.POS.Interface
{
    /// <summary>
    /// A POS import that polls its source and hands the rows on (RadiantRPOS).
    /// </summary>
    public interface IPosData
    {
        void ProcessData();
    }
}
