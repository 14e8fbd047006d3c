/*
 * Carries a success flag and the build output text together.
 */
namespace Brinofen.MSBuild {
    public class MsBuildApiResult {
        public bool Success { get; set; }
        public string BuildOutput { get; set; }
    }
}
