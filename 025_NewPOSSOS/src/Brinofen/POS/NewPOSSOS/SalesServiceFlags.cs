namespace Brinofen.POS.NewPOSSOS
{
    /// <summary>
    /// The Flag of the speed-of-service rows: they carry no service type.
    /// </summary>
    public enum SalesServiceFlags
    {
        None = 0
    }
}
