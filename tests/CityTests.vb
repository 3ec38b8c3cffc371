Imports CitiesXL_PakUnpak

Public Class CityTests
    Inherits Harness

    ''' <summary>
    ''' 600 bytes cycling 0, 1, ..., 6, 0, 1, ...: a payload that must come back byte for byte after
    ''' export, unpacking and import.
    ''' </summary>
    Private Shared ReadOnly Save As Byte() = Enumerable.Range(0, 600).Select(Function(i) CByte(i Mod 7)).ToArray()
    Private ReadOnly Saves As String = Path.Combine(Work, "saves")
    Private ReadOnly Paks As String = Path.Combine(Work, "paks")

    ''' <summary>
    ''' A save folder as the game keeps it: cities.cxl naming two cities, the first one's save file
    ''' present, the second one's missing; and a PAKS folder with the game's archives.
    ''' </summary>
    Public Sub New()
        ' Each luatable's key is a save file name and its CityName luaitem the name the lists
        ' show; the lines are tab-indented and joined with CRLF.
        Put("saves/cities.cxl", Bytes(String.Join(vbCrLf, "<?xml version=""1.0"" encoding=""utf-8""?>", "<luatable>",
            vbTab & vbTab & "<luatable key='SoloSaveRegion1Map6.sol'>", vbTab & vbTab & vbTab & "<luaitem key='CityName' value='Lyon'/>", vbTab & vbTab & "</luatable>",
            vbTab & vbTab & "<luatable key='SoloSaveRegion3Map7.sol'>", vbTab & vbTab & vbTab & "<luaitem key='CityName' value='Nantes'/>", vbTab & vbTab & "</luatable>",
            "</luatable>", "")))
        Put("saves/SoloSaveRegion1Map6.sol", Save)
        ' Six archives holding only the MCPK magic, with names that mix .pak and .patch and upper
        ' and lower case, for the mods list checks.
        For Each archive In {"all_base.pak", "l10n_fr.pak", "land_01.pak", "LAND_02.pak", "master.pak", "MOD_trams.patch"}
            Put("paks/" & archive, Bytes("MCPK"))
        Next
    End Sub

    Private Sub Settings(language As String)
        ' WriteIni replaces the whole App.ini, so this drops the harness's own lines and gives the
        ' language, the save folder and the PAKS folder.
        WriteIni("[Language]", "Default=" & language, "[SaveGame]", "Default Folder=" & Saves, "[PaksFolder]", "Default Folder=" & Paks)
    End Sub

    ''' <summary>Puts the two mod patches that Ville Import asks for into the PAKS folder.</summary>
    Private Sub CopyPatches()
        For Each patch In {"YY_mod_carte_vierge.patch", "YY_modregion_base.patch"}
            File.Copy(Path.Combine(ProgramDir, "mods", patch), Path.Combine(Paks, patch))
        Next
    End Sub

    ''' <summary>Exports the city of the list's row as the export button does once its file is chosen.</summary>
    Private Function Export(tool As Cityexport, row As Integer) As String
        ' The target is named after column 0, so row 0 gives Lyon.cxlsav in the export folder; the
        ' source joins the save folder and column 1 with a backslash, and 3 and 383 match the
        ' PATCH Version and Built defaults of Options.
        Dim target = Path.Combine(Work, "export", tool.ListView1.Items(row).Text & ".cxlsav")
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        Call New ExportCity().Pak(Saves & "\" & tool.ListView1.Items(row).SubItems(1).Text, target, 3, 383, tool.CheckBox1.Checked)
        Return target
    End Function

    <Fact>
    Public Sub ExportListsTheCitiesAndWritesTheSaveWithTheModsList()
        Settings("French")
        Dim tool = Forms.Cityexport
        tool.Show()
        tool.Button2.PerformClick()
        Assert.Equal({"Lyon", "Nantes"}, tool.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        ' With French, the missing save of Nantes shows the French error text instead of a file
        ' name.
        Assert.Equal({"SoloSaveRegion1Map6.sol", "ERREUR! Fichier absent!"}, tool.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))

        Dim archive = Export(tool, 0)
        Call New Unpak().UnPak(archive, Path.Combine(Work, "out"))
        Assert.Equal(Save, File.ReadAllBytes(Path.Combine(Work, "out", "SoloSaveRegion1Map6.sol")))
        ' The mods list is looked for in the export folder, beside the archive; it must name the
        ' .patch file and no .pak archive.
        Dim mods = File.ReadAllLines(Path.Combine(Work, "export", "Liste des mods - Mods list.txt"))
        Assert.Contains("MOD_trams.patch", mods)
        Assert.DoesNotContain(mods, Function(line) line.EndsWith(".pak"))
    End Sub

    <Fact>
    Public Sub ImportListsTheSlotsAndWritesTheSaveAndItsEntry()
        ' Silent keeps every message box away; the patches are needed because the import form
        ' closes without them.
        Settings("Silent")
        CopyPatches()
        Forms.Cityexport.Show()
        Forms.Cityexport.Button2.PerformClick()
        Dim archive = Export(Forms.Cityexport, 0)

        Dim tool = Forms.CityImport
        tool.Show()
        tool.Button4.PerformClick()
        Dim slots = tool.ListView1.Items.Cast(Of ListViewItem)().ToDictionary(Function(i) i.Text, Function(i) i.SubItems(1).Text)
        ' Ten slots, of which only "Region 1 Slot 6", the slot of SoloSaveRegion1Map6.sol, holds a
        ' city; the other nine show "-".
        Assert.Equal(10, slots.Count)
        Assert.Equal("Lyon", slots("Region 1 Slot 6"))
        Assert.Equal(9, slots.Values.Where(Function(city) city = "-").Count())

        tool.TextBox2.Text = archive
        tool.TextBox3.Text = "Ma Ville"
        tool.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Region 2 Slot 7").Selected = True
        tool.Button3.PerformClick()
        ' Slot "Region 2 Slot 7" becomes the file solosaveregion2map7.sol in lower case, while its
        ' cities.cxl entry keeps the key SoloSaveRegion2Map7.sol.
        Assert.Equal(Save, File.ReadAllBytes(Path.Combine(Saves, "solosaveregion2map7.sol")))
        Dim cities As New Xml.XmlDocument()
        cities.Load(Path.Combine(Saves, "cities.cxl"))
        Assert.Equal("Ma Ville", cities.SelectSingleNode("//luatable[@key='SoloSaveRegion2Map7.sol']/luaitem[@key='CityName']/@value").Value)
        Assert.Equal(3, cities.SelectNodes("//luaitem[@key='CityName']").Count)
    End Sub

    <Fact>
    Public Sub ImportOfACorruptSaveSaysSoAndNotThatTheCityIsImported()
        Settings("French")
        MainWindow()
        CopyPatches()
        Dim archive As String = Nothing
        ' Under French the export may open message boxes; Answering accepts any that appear.
        Answering(False, Sub()
                             Forms.Cityexport.Show()
                             Forms.Cityexport.Button2.PerformClick()
                             archive = Export(Forms.Cityexport, 0)
                         End Sub)
        Dim corrupt = File.ReadAllBytes(archive)
        ' Eight bytes from offset 48 are overwritten with 255, damaging the archive's content.
        Array.Copy(Enumerable.Repeat(CByte(255), 8).ToArray(), 0, corrupt, 48, 8)
        File.WriteAllBytes(archive, corrupt)
        Dim cities = File.ReadAllBytes(Path.Combine(Saves, "cities.cxl"))

        Dim tool = Forms.CityImport
        tool.Show()
        tool.Button4.PerformClick()
        tool.TextBox2.Text = archive
        tool.TextBox3.Text = "Ma Ville"
        tool.ListView1.Items(3).Selected = True
        ' The titles of the boxes that appear must include the error and not the French
        ' job-finished box.
        Dim boxes = Answering(False, AddressOf tool.Button3.PerformClick)
        Assert.Contains("Compression Error", boxes)
        Assert.DoesNotContain("Job Terminé", boxes)
        Assert.Equal(cities, File.ReadAllBytes(Path.Combine(Saves, "cities.cxl")))
    End Sub

    <Fact>
    Public Sub ListingAFolderWithoutCitiesCxlLeavesBothListsEmpty()
        Settings("Silent")
        CopyPatches()
        File.Delete(Path.Combine(Saves, "cities.cxl"))
        Forms.Cityexport.Show()
        Forms.Cityexport.Button2.PerformClick()
        Assert.Empty(Forms.Cityexport.ListView1.Items)
        Forms.CityImport.Show()
        Forms.CityImport.Button4.PerformClick()
        Assert.Empty(Forms.CityImport.ListView1.Items)
    End Sub

    <Fact>
    Public Sub ImportClosesWithoutThePatchesAndImportsNothingWithAnEmptyField()
        Settings("Silent")
        Dim tool = Forms.CityImport
        tool.Show()
        ' Without the two patches in the PAKS folder the form closes itself when shown, so it is
        ' either disposed or hidden.
        Assert.True(tool.IsDisposed OrElse Not tool.Visible)

        CopyPatches()
        Dim cities = File.ReadAllBytes(Path.Combine(Saves, "cities.cxl"))
        ' My.Forms gives a new instance once the previous one has been disposed.
        tool = Forms.CityImport
        tool.Show()
        tool.Button4.PerformClick()
        tool.TextBox3.Text = "Ma Ville"
        tool.ListView1.Items(3).Selected = True
        ' TextBox2, the archive, is left empty, so nothing may change; the ordinal sort puts
        ' SoloSaveRegion1Map6.sol first because upper-case S (83) comes before lower-case c (99).
        tool.Button3.PerformClick()
        Assert.Equal(cities, File.ReadAllBytes(Path.Combine(Saves, "cities.cxl")))
        Assert.Equal({"SoloSaveRegion1Map6.sol", "cities.cxl"}, Directory.GetFiles(Saves).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Sub
End Class
