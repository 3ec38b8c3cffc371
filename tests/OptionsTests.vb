Imports CitiesXL_PakUnpak

Public Class OptionsTests
    Inherits Harness

    ''' <summary>A value of App.ini, read as plain text.</summary>
    Private Shared Function Setting(section As String, key As String) As String
        ' The section is the last header line seen, and a key matches only as a "key=" prefix
        ' within it; Nothing means the key is absent.
        Dim current As String = ""
        For Each line In File.ReadAllLines(IniFile)
            If line.StartsWith("[") Then current = line.Trim("["c, "]"c)
            If current = section AndAlso line.StartsWith(key & "=") Then Return line.Substring(key.Length + 1)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub OkWritesTheSettingsAndTheMainWindowTakesThem()
        ' App.ini has no DefaultPaths or PATCH section, so TextBox1 and TextBox11 must show the
        ' table's defaults "c:\" and "383".
        WriteIni("[Language]", "Default=Silent", "[PaksFolder]", "Default Folder=/old/paks")
        Dim main = MainWindow()
        Dim tool = Forms.Options
        tool.Show()
        Assert.Equal("/old/paks", tool.TextBox7.Text)
        Assert.Equal("c:\", tool.TextBox1.Text)
        Assert.Equal("383", tool.TextBox11.Text)
        tool.ComboBoxLangue.SelectedItem = "English"
        tool.TextBox7.Text = Path.Combine(Work, "paks")
        tool.OK_Button.PerformClick()

        Assert.Equal("English", Setting("Language", "Default"))
        Assert.Equal(Path.Combine(Work, "paks"), Setting("PaksFolder", "Default Folder"))
        ' A default shown but never stored is written too once OK is pressed.
        Assert.Equal("c:\", Setting("DefaultPaths", "Compression Source Folder"))
        ' main.langue being English shows that OK made the main window reload App.ini.
        Assert.Equal("English", main.langue)
        ' After Close, Forms.Options gives a new form, which reads the values back from App.ini.
        tool = Forms.Options
        tool.Show()
        Assert.Equal("English", tool.ComboBoxLangue.Text)
        Assert.Equal(Path.Combine(Work, "paks"), tool.TextBox7.Text)
    End Sub

    <Fact>
    Public Sub CancelLeavesAppIniAsItWas()
        WriteIni("[Language]", "Default=Silent", "[PaksFolder]", "Default Folder=/old/paks")
        Dim before = File.ReadAllBytes(IniFile)
        MainWindow()
        Dim tool = Forms.Options
        tool.Show()
        tool.ComboBoxLangue.SelectedItem = "English"
        tool.TextBox7.Text = Path.Combine(Work, "paks")
        tool.Cancel_Button.PerformClick()
        Assert.Equal(before, File.ReadAllBytes(IniFile))
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheVersion()
        Dim about = Forms.aPropos
        about.Show()
        ' Contains, as the label puts "Version " before the number.
        Assert.Contains(GetType(PakUnpak).Assembly.GetName().Version.ToString(), about.LabelVersion.Text)
    End Sub

    <Fact>
    Public Sub HelpHandsThePageBesideTheProgramToTheOpener()
        ' Mono hands no document to a browser, but starts an executable file itself: the page is
        ' swapped for a script that records the path it is started with.
        Dim page = Path.Combine(ProgramDir, "Aide", "French.html")
        ' The page's bytes are kept so the Finally block can restore it and clear its execute bit
        ' for later tests.
        Dim html = File.ReadAllBytes(page)
        Try
            ' $0 makes the script record its own path, the path it was started with.
            Recorder(page, "$0")
            WriteIni("[Language]", "Default=French")
            MainWindow().AideToolStripMenuItem1.PerformClick()
            Assert.Equal(page, Recorded())
        Finally
            File.WriteAllBytes(page, html)
            Process.Start("chmod", "-x """ & page & """").WaitForExit()
        End Try
    End Sub
End Class
