Imports System.IO

''' <summary>The settings file routines (mod_FileIO) that keep the writing-service credentials.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub SettingsAreWrittenChangedAndReadBackAndAMissingFileOrKeyGivesBang()
        ' A fresh GUID gives each run its own file, which does not exist yet.
        Dim file As String = Path.Combine(Path.GetTempPath(), "amr-settings-" & Guid.NewGuid().ToString("N") & ".ini")
        ' Reading from a missing file gives "!".
        Assert.Equal("!", GetFromFile_new(1, "iwriteruser", file))

        UpdateFile_new(1, "iwriteruser", "demo", file)
        UpdateFile_new(1, "iwriterapi", "key-1", file)
        ' A second write to the same key replaces its value rather than adding a line.
        UpdateFile_new(1, "iwriterapi", "key-2", file)

        Assert.Equal("demo", GetFromFile_new(1, "iwriteruser", file))
        Assert.Equal("key-2", GetFromFile_new(1, "iwriterapi", file))
        Assert.Equal("!", GetFromFile_new(1, "serial", file))
        ' A record opens with "index: n" and holds "name: value" lines. A file created here gets
        ' no "_properties_end" line.
        Assert.Equal({"index: 1", "iwriteruser: demo", "iwriterapi: key-2"}, IO.File.ReadAllLines(file))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub APropertyIsReadAndWrittenInsideItsOwnRecordOnly()
        Dim file As String = Path.Combine(Path.GetTempPath(), "amr-settings-" & Guid.NewGuid().ToString("N") & ".ini")
        ' Two records, each closed by _properties_end.
        IO.File.WriteAllLines(file, {"index: 1", "iwriteruser: demo", "_properties_end", "", "index: 2", "iwriterapi: other", "_properties_end"})
        ' iwriterapi exists only in record 2, so record 1 gives "!". Record 3 is absent and gives
        ' "!" too.
        Assert.Equal("!", GetFromFile_new(1, "iwriterapi", file))
        Assert.Equal("!", GetFromFile_new(3, "iwriteruser", file))

        UpdateFile_new(1, "iwriterapi", "key-1", file)
        UpdateFile_new(1, "user", "u", file)
        ' New properties go before record 1's end marker, in the order they were written, and
        ' record 2 is left as it was.
        Assert.Equal({"index: 1", "iwriteruser: demo", "iwriterapi: key-1", "user: u", "_properties_end", "", "index: 2", "iwriterapi: other", "_properties_end"}, IO.File.ReadAllLines(file))
        Assert.Equal("key-1", GetFromFile_new(1, "iwriterapi", file))
        Assert.Equal("other", GetFromFile_new(2, "iwriterapi", file))
        IO.File.Delete(file)
    End Sub
End Class
