/*
 * Carries the name of a file being processed along with a settable option for how to process it.
 */
namespace Brinofen.MSBuild.SqlServerTarget {
    internal class ProcessingFileEventArgs {
        public ProcessingFileEventArgs(string fileName) {
            FileName = fileName;
        }

        public FileProcessOption FileProcessOption {
            get;
            set;
        }

        public string FileName { get; set; }
    }
}
