/*
 * Exposes the add-on item product record type as a fixed string.
 */
namespace Brinofen.NewPOS
{
    internal class ProductRecordType
    {
        public static string AddOnItem
        {
            get { return "AddOnItem"; }
        }
    }
}
