Imports System.IO
Imports RENVATEC.Utilities.RENVATECUtils
Imports Xunit

Public Class ManageFilesTests

    <Fact>
    Public Sub CreateArchiveFileName_StampsTheBareNameAndKeepsTheExtension()
        ' The directory part is dropped, so only the bare file name gets the _A_ stamp, and the
        ' extension is kept.
        Dim name As String = ManageFiles.CreateArchiveFileName(Path.Combine("in", "report.pdf"))
        ' The default style stamps eight date digits and six time digits, joined by underscores,
        ' between the bare name and the extension.
        Assert.Matches("^report_A_\d{8}_\d{6}\.pdf$", name)
        Assert.Matches("^report_A_\d{8}\.pdf$", ManageFiles.CreateArchiveFileName("report.pdf", ManageFiles.ArchiveFileNameStyle.DateStamped))
        ' This style adds a further group of four digits after the time.
        Assert.Matches("^report_A_\d{8}_\d{6}_\d{4}\.pdf$", ManageFiles.CreateArchiveFileName("report.pdf", ManageFiles.ArchiveFileNameStyle.DateTimeWithMilliseconds))
        ' Prefix style puts the date and time in front of the name and leaves out the _A_ marker.
        Assert.Matches("^\d{8}_\d{6}_report\.pdf$", ManageFiles.CreateArchiveFileName("report.pdf", ManageFiles.ArchiveFileNameStyle.Prefix))
    End Sub

    <Fact>
    Public Sub GetArchiveFolderName_BuildsDatedFoldersUnderTheBase()
        Dim base As String = Path.Combine("data", "in")
        ' The default folder style is a plain Archive folder under the base, with no date part.
        Assert.Equal(Path.Combine(base, "Archive"), ManageFiles.GetArchiveFolderName(base))
        ' The character class accepts either slash, so the match holds whichever path separator
        ' the platform uses.
        Assert.Matches("Archive[\\/]\d{4}[\\/]\d{2}$", ManageFiles.GetArchiveFolderName(base, ManageFiles.ArchiveFolderStyle.Archive_yyyy_MM))
        ' The third argument replaces the default folder name, and this style adds the current
        ' weekday name, which the test reads from DateTime.Now to build the same path.
        Assert.Equal(Path.Combine(base, "Errors", DateTime.Now.DayOfWeek.ToString()), ManageFiles.GetArchiveFolderName(base, ManageFiles.ArchiveFolderStyle.DateByDayOfWeek, "Errors"))
        ' With this style, the given name is followed by _bkp_ and four digits.
        Assert.Matches("Bkp_bkp_\d{4}$", ManageFiles.GetArchiveFolderName(base, ManageFiles.ArchiveFolderStyle.FolderSampleName_bkp_YYMM, "Bkp"))
    End Sub

    <Fact>
    Public Sub ArchiveFile_MovesTheFileIntoTheArchiveFolder()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "t020_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim source As String = Path.Combine(dir, "sales.csv")
            File.WriteAllText(source, "1,2")

            ' InSubFolder puts the archive folder, named by the last argument, beside the source
            ' file; the file is moved rather than copied, so the source must be gone and the
            ' content must be unchanged.
            Dim archived As String = ManageFiles.ArchiveFile(source, ManageFiles.ArchiveFolderStyle.InSubFolder, ManageFiles.ArchiveFileNameStyle.DateTimeStamped, "Done")

            Assert.False(File.Exists(source))
            Assert.Equal(Path.Combine(dir, "Done"), Path.GetDirectoryName(archived))
            Assert.Matches("^sales_A_\d{8}_\d{6}\.csv$", Path.GetFileName(archived))
            Assert.Equal("1,2", File.ReadAllText(archived))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
