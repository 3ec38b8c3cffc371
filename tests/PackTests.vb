Imports CitiesXL_PakUnpak

Public Class PackTests
    Inherits Harness

    ''' <summary>
    ''' Two hundred copies of one short tag make a payload that compresses well, and the size check
    ''' after compressing needs it to be larger than the whole finished patch.
    ''' </summary>
    Private Shared ReadOnly Compressible As Byte() = Bytes(String.Concat(Enumerable.Repeat("<building id='42'/>", 200)))
    ''' <summary>
    ''' Each byte is (i * 7919 + 13) Mod 251, so i = 0 gives 13 and i = 1 gives 151; the values stay
    ''' below 251 and the run first repeats at i = 251, leaving little for compression to remove.
    ''' </summary>
    Private Shared ReadOnly Incompressible As Byte() = Enumerable.Range(0, 300).Select(Function(i) CByte((i * 7919 + 13) Mod 251)).ToArray()

    <Fact>
    Public Sub CompressThenDecompressGivesBackTheFiles()
        ' The asserts on the table header expect Version=5 and Built=777 from this ini to come
        ' back out of the written patch.
        WriteIni("[Language]", "Default=Silent", "[PATCH]", "Version=5", "Built=777")
        Put("mod/data/city/a.xml", Compressible)
        Put("mod/data/b.bin", Incompressible)
        Dim main = MainWindow()
        ' The source is the data folder itself, and the asserted table names begin with data/ and
        ' use forward slashes, so entries are named from the parent of the chosen folder.
        main.TextBox1.Text = Path.Combine(Work, "mod", "data")
        main.TextBox2.Text = Path.Combine(Work, "MOD_city.patch")
        ' A source that another program holds open for reading is read all the same.
        Using held As New FileStream(Path.Combine(Work, "mod", "data", "b.bin"), FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The click runs while the read handle is still open, so the pack has to open its
            ' sources read-only with read sharing, or b.bin would be missing from the table.
            main.ButtonCompress.PerformClick()
        End Using

        Dim version, built As Integer
        Dim names = TableNames(Path.Combine(Work, "MOD_city.patch"), version, built)
        Assert.Equal(5, version)
        Assert.Equal(777, built)
        ' Sorting first keeps the check independent of the order in which entries are stored.
        Assert.Equal({"data/b.bin", "data/city/a.xml"}, names.OrderBy(Function(n) n))
        ' The whole patch holds both files and a table yet is smaller than a.xml alone, which can
        ' only hold if a.xml was stored compressed.
        Assert.True(New FileInfo(Path.Combine(Work, "MOD_city.patch")).Length < Compressible.Length)

        main.TextBox3.Text = Path.Combine(Work, "MOD_city.patch")
        main.TextBox4.Text = Path.Combine(Work, "out")
        main.ButtonDecompress.PerformClick()
        Assert.Equal(Compressible, File.ReadAllBytes(Path.Combine(Work, "out", "data", "city", "a.xml")))
        ' The file that does not shrink must still come back byte for byte.
        Assert.Equal(Incompressible, File.ReadAllBytes(Path.Combine(Work, "out", "data", "b.bin")))
        Assert.True(main.ButtonCompress.Enabled AndAlso main.ButtonDecompress.Enabled)
    End Sub

    <Fact>
    Public Sub CompressRefusesAFolderWithoutDataAndEmptyFields()
        ' This source has no data folder in its path, and the next click has an empty source box;
        ' the compress click refuses both, so no patch appears.
        Put("mod/city/a.xml", Compressible)
        Dim main = MainWindow()
        main.TextBox1.Text = Path.Combine(Work, "mod")
        main.TextBox2.Text = Path.Combine(Work, "MOD_city.patch")
        main.ButtonCompress.PerformClick()
        main.TextBox1.Text = ""
        main.ButtonCompress.PerformClick()
        Assert.False(File.Exists(Path.Combine(Work, "MOD_city.patch")))
        Assert.True(main.ButtonCompress.Enabled)
    End Sub

    <Fact>
    Public Sub CancellingTheOutputFileGivesTheDefaultNameInTheLastChosenFolder()
        ' The ini names Work as the output folder, but the dialog is then aimed at the mods
        ' subfolder, so the folder used for the default name can be told apart from the ini's.
        WriteIni("[Language]", "Default=Silent", "[DefaultPaths]", "Compression Fichier Sortie=" & Work)
        Directory.CreateDirectory(Path.Combine(Work, "mods"))
        Dim main = MainWindow()
        main.SaveFileDialog1.FileName = Path.Combine(Work, "mods", "MOD_city.patch")
        ' With False, the box takes the dialog's chosen name as it stands.
        Answering(False, AddressOf main.Button2.PerformClick)
        Assert.Equal(Path.Combine(Work, "mods", "MOD_city.patch"), main.TextBox2.Text)
        ' With True, the box falls back to MOD_default.patch, joined by a literal backslash to the
        ' folder of the previous choice, and that folder becomes the dialog's next starting
        ' folder.
        Answering(True, AddressOf main.Button2.PerformClick)
        Assert.Equal(Path.Combine(Work, "mods") & "\MOD_default.patch", main.TextBox2.Text)
        Assert.Equal(Path.Combine(Work, "mods"), main.SaveFileDialog1.InitialDirectory)
    End Sub

    <Fact>
    Public Sub DecompressRefusesAFileThatIsNotMcpkAndEmptyFields()
        ' A file that starts with PK and padding is not accepted by the decompress click; neither
        ' it nor an empty source box leads to the output folder being created.
        Dim notAnArchive = Put("base.pak", Bytes("PK" & New String("x"c, 100)))
        Dim main = MainWindow()
        main.TextBox3.Text = notAnArchive
        main.TextBox4.Text = Path.Combine(Work, "out")
        main.ButtonDecompress.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(Work, "out")))
        main.TextBox3.Text = ""
        main.ButtonDecompress.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(Work, "out")))
        Assert.True(main.ButtonDecompress.Enabled)
    End Sub

    <Fact>
    Public Sub UnpackTheWholeGameTakesEveryPakAndPatch()
        Put("mods/one/data/x.xml", Compressible)
        Put("mods/two/data/y.bin", Incompressible)
        Directory.CreateDirectory(Path.Combine(Work, "game", "paks"))
        ' One input is a .pak at the game root and the other a .patch a level down, so the
        ' full-game tool has to search subfolders and take both extensions.
        Call New RePak().Pak(Path.Combine(Work, "mods", "one", "data"), Path.Combine(Work, "game", "one.pak"), 3, 383)
        Call New RePak().Pak(Path.Combine(Work, "mods", "two", "data"), Path.Combine(Work, "game", "paks", "two.patch"), 3, 383)
        Dim tool = Forms.UnpakFullGame
        tool.Show()
        tool.TextBox1.Text = Path.Combine(Work, "game")
        tool.TextBox2.Text = Path.Combine(Work, "out")
        tool.ButtonDecompress.PerformClick()
        ' Both archives unpack into one shared tree under out\data.
        Assert.Equal(Compressible, File.ReadAllBytes(Path.Combine(Work, "out", "data", "x.xml")))
        Assert.Equal(Incompressible, File.ReadAllBytes(Path.Combine(Work, "out", "data", "y.bin")))
    End Sub

    <Fact>
    Public Sub LvlArchiveUnpacksToTheSameFileUnderItsName()
        ' Button3 of the level tool wraps this payload into city.lvl; the main window then unpacks
        ' it, and the bytes return at the root of out under the .lvl.bin name.
        Dim level = Put("city.lvl.bin", Compressible)
        Dim tool = Forms.LVLcreate
        tool.Show()
        tool.TextBox1.Text = level
        tool.TextBox2.Text = Path.Combine(Work, "city.lvl")
        tool.Button3.PerformClick()
        Dim main = MainWindow()
        main.TextBox3.Text = Path.Combine(Work, "city.lvl")
        main.TextBox4.Text = Path.Combine(Work, "out")
        main.ButtonDecompress.PerformClick()
        Assert.Equal(Compressible, File.ReadAllBytes(Path.Combine(Work, "out", "city.lvl.bin")))
    End Sub
End Class
