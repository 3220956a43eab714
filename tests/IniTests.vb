Imports System.IO
Imports Xunit

Public Class IniTests

    ' Job 3: values written under sections and keys read back; other keys stay; missing reads "".
    <Fact> Public Sub WrittenValuesReadBackAndMissingOnesReadEmpty()
        ' A fresh folder under the temp path keeps earlier files, including the program's own INI
        ' file, out of these reads.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file = folder & "\" & INI_write.INIfile
        Try
            ' Prompt is written twice with other entries in between, so the reads check that a
            ' rewrite replaces the value and leaves the rest alone.
            INI_write.WriteIni("Passwd", "Prompt", "first", file)
            INI_write.WriteIni("Other", "Name", "second", file)
            INI_write.WriteIni("Passwd", "Size", "third", file)
            INI_write.WriteIni("Passwd", "Prompt", "again", file)
            Assert.Equal("again", INI_write.ReadINI("Passwd", "Prompt", file))
            Assert.Equal("second", INI_write.ReadINI("Other", "Name", file))
            ' The casing differs here, so the lookup must ignore case in both the section and the
            ' key.
            Assert.Equal("third", INI_write.ReadINI("passwd", "SIZE", file))
            Assert.Equal("", INI_write.ReadINI("Passwd", "Name", file))
            Assert.Equal("", INI_write.ReadINI("Missing", "Prompt", file))
            Assert.Equal("", INI_write.ReadINI("Passwd", "Prompt", folder & "\missing.ini"))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
