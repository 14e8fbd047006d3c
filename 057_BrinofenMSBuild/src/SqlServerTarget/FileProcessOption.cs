/*
 * Three choices: continue, skip the current file, or stop processing.
 */
namespace Brinofen.MSBuild.SqlServerTarget
{
    internal enum FileProcessOption
    {
        Continue=0,
        SkipFile=1,
        StopProcessing=2
    }

}
