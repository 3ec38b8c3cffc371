''' <summary>
''' Checks that the main window fills its four path boxes and its language from the ini file, and
''' falls back to fixed values when the file is gone. The output box is the configured output folder
''' followed by a literal \MOD_default.patch, so /mods/out becomes /mods/out\MOD_default.patch and
''' the default c:\ becomes c:\\MOD_default.patch. Without the ini, each path box reads c:\ and the
''' language is French.
''' </summary>
Public Class StartTests
    Inherits Harness

    <Fact>
    Public Sub MainWindowShowsTheFourPathsAndLanguageOfAppIni()
        WriteIni("[DefaultPaths]", "Compression Source Folder=/mods/city/data", "Compression Fichier Sortie=/mods/out",
                 "Decompression Fichier Source=/game/paks/base.pak", "Decompression Destination Folder=/game/unpacked",
                 "[Language]", "Default=English")
        Dim main = MainWindow()
        Assert.Equal("/mods/city/data", main.TextBox1.Text)
        Assert.Equal("/mods/out\MOD_default.patch", main.TextBox2.Text)
        Assert.Equal("/game/paks/base.pak", main.TextBox3.Text)
        Assert.Equal("/game/unpacked", main.TextBox4.Text)
        Assert.Equal("English", main.langue)
    End Sub

    <Fact>
    Public Sub WithoutAppIniTheCodeDefaultsAppear()
        File.Delete(IniFile)
        Dim main = MainWindow()
        Assert.Equal("c:\", main.TextBox1.Text)
        Assert.Equal("c:\\MOD_default.patch", main.TextBox2.Text)
        Assert.Equal("c:\", main.TextBox3.Text)
        Assert.Equal("c:\", main.TextBox4.Text)
        Assert.Equal("French", main.langue)
    End Sub
End Class
