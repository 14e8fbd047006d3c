/*
 * Folder manager whose scripts run only once per target: before each file in a Default pass it
 * checks the control table and skips scripts already recorded there.
 */
using System.IO;
namespace Brinofen.MSBuild.SqlServerTarget
{
    internal class RunOnceManager : FolderManager
    {
        public RunOnceManager(SqlVersion versionTask, string folderName, bool shouldProcess, int missingObjectRetries)
            : base(versionTask, folderName, shouldProcess, missingObjectRetries)
        {
        }
        protected override void OnFileProcessing(object sender, ProcessingFileEventArgs args)
        {
            base.OnFileProcessing(sender, args);
            // Overwrites whatever a subscriber chose, so only the checks below decide the outcome.
            args.FileProcessOption = FileProcessOption.Continue;
            if (this.ScriptWasRun(TaskRef.TargetDatabase, System.IO.Path.GetFileName(args.FileName)))
            {
                args.FileProcessOption = FileProcessOption.SkipFile;
                return;
            }
            if (TaskRef.NoExec)
            {
                // Under NoExec, each new file gets its own trial run here; a failure returns
                // StopProcessing and turns the whole folder off.
                if (!base.ValidateWithNoExec(args.FileName))
                {
                    args.FileProcessOption = FileProcessOption.StopProcessing;
                    this.ShouldProcess = false;
                }
            }
        }
        /// <summary>
        /// The folder-wide trial run is bypassed because files are tried one at a time in
        /// OnFileProcessing.
        /// </summary>
        protected override bool ValidateWithNoExec(string file)
        {
            return true;
        }
    }
}
