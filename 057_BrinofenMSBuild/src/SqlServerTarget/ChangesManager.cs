/*
 * Declares an internal class whose only member is an empty constructor.
 */
namespace Brinofen.MSBuild.SqlServerTarget
{
    internal class ChangesManager
    {
        public ChangesManager()
        {
            
        }
    }
}
