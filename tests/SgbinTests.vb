Imports CitiesXL_PakUnpak

Public Class SgbinTests
    Inherits Harness

    ''' <summary>A DDS texture whose pixel format says DXT1.</summary>
    Private Shared ReadOnly Texture As Byte() = Bytes("DDS ").Concat(New Byte(79) {}).Concat(Bytes("DXT1")).Concat(Enumerable.Repeat(CByte(7), 64)).ToArray()

    ''' <summary>A DXT5 texture that compression does not make smaller.</summary>
    Private Shared ReadOnly Noise As Byte() = Bytes("DDS ").Concat(Enumerable.Range(0, 80).Select(Function(i) CByte((i * 7919 + 13) Mod 251))).Concat(Bytes("DXT5")).Concat(Enumerable.Range(80, 64).Select(Function(i) CByte((i * 7919 + 13) Mod 251))).ToArray()

    ''' <summary>The texture as an .sgbin holds it: ten bytes before it, its length in bytes 6 to 9, two after.</summary>
    Private Shared Function Wrapped(dds As Byte()) As Byte()
        ' For Texture, 4 + 80 + 4 + 64 = 152 bytes, so bytes 6 to 9 hold 152, 0, 0, 0 in
        ' BitConverter's little-endian order on the usual Windows platforms, and the wrapped entry
        ' is 164 bytes long. Both textures put their FourCC at offset 84, where a DDS header keeps
        ' it, and the unpacked names carry (DXT1) or (DXT5) to match.
        Return New Byte() {1, 0, 0, 128, 190, 190}.Concat(BitConverter.GetBytes(dds.Length)).Concat(dds).Concat({CByte(237), CByte(237)}).ToArray()
    End Function

    <Fact>
    Public Sub UnpackWritesEntriesTexturesAndFileNameDat()
        ' The capitalised Bridge starts at offset 87 of the first level, and FileName.dat is
        ' expected to record it as OriginalNameMinMaj.
        Dim l1 As Byte() = Bytes(New String("."c, 87) & "Bridge, bridge")
        ' Each entry pairs a name with its content: roof and wall carry wrapped DDS data, and the
        ' others plain bytes.
        Dim archive = Put("bridge.sgbin", Sgbin("bridge_l1", l1, "graph.bin", Bytes("graph of the bridge"), "roof", Wrapped(Texture), "wall", Wrapped(Noise)))
        Dim tool = Forms.FormSgbinUnpak
        tool.Show()
        tool.TextBox1.Text = archive
        tool.TextBox2.Text = Path.Combine(Work, "out")
        tool.ButtonDecompress.PerformClick()

        ' Output goes to a folder named after the archive without its extension.
        Dim folder = Path.Combine(Work, "out", "bridge")
        Assert.Equal(l1, File.ReadAllBytes(Path.Combine(folder, "bridge_l1")))
        Assert.Equal(Bytes("graph of the bridge"), File.ReadAllBytes(Path.Combine(folder, "graph.bin")))
        ' Texture entries come back unwrapped, with the ten leading and two trailing bytes gone,
        ' named with the FourCC in parentheses before the entry name and .dds after. Noise shows
        ' this also holds for an entry that compression does not shrink.
        Assert.Equal(Texture, File.ReadAllBytes(Path.Combine(folder, "(DXT1)roof.dds")))
        Assert.Equal(Noise, File.ReadAllBytes(Path.Combine(folder, "(DXT5)wall.dds")))
        Dim dat = File.ReadAllText(Path.Combine(folder, "FileName.dat"))
        Assert.Contains("OriginalName=bridge_l1", dat)
        Assert.Contains("OriginalNameMinMaj=Bridge", dat)
        Assert.True(tool.ButtonDecompress.Enabled)
    End Sub

    ''' <summary>Repacks a model folder of the work folder through its form, the name box answered.</summary>
    Private Sub Repack(folder As String, newName As String)
        Dim answer = Forms.InputBoxSgbinRepak
        ' The name box opens during the compress click, so its answer has to be set up beforehand
        ' in a Shown handler that types the new name and confirms.
        AddHandler answer.Shown, Sub()
                                     answer.TextBox1.Text = newName
                                     answer.OK_Button.PerformClick()
                                 End Sub
        Dim tool = Forms.FormSgbinRepak
        tool.Show()
        tool.TextBox1.Text = Path.Combine(Work, folder)
        tool.TextBox2.Text = Work
        tool.ButtonCompress.PerformClick()
    End Sub

    <Fact>
    Public Sub RepackWritesTheSgbinUnderTheNewNameAndKeepsEveryOtherByte()
        Dim everyByte As Byte() = Enumerable.Range(0, 256).Select(Function(b) CByte(b)).ToArray()
        ' Every byte value from 0 to 255 surrounds the name text, so the repack must change only
        ' the name and pass all other bytes, non-text ones included, through untouched.
        Put("bridge/bridge_l1", everyByte.Concat(Bytes("Bridge, bridge")).Concat(everyByte).ToArray())
        Put("bridge/bridge_l2", Bytes("second level of the bridge"))
        Put("bridge/graph.bin", Bytes("Bridge bridge"))
        Put("bridge/bridge.sg", Bytes("scene of the bridge"))
        Put("bridge/(DXT1)roof.dds", Texture)
        ' FileName.dat records the original name that the repack replaces; without it nothing is
        ' written.
        Put("bridge/FileName.dat", Bytes("[SGBINinfo]" & vbCrLf & "OriginalName=bridge_l1" & vbCrLf & "OriginalNameMinMaj=Bridge" & vbCrLf))
        Repack("bridge", "castle")

        Dim version, built As Integer
        ' Ordinal order is needed because '.' (0x2E) sorts before '_' (0x5F), putting castle.sg
        ' ahead of castle_l1. The table shows names starting with bridge renamed, graph.bin kept,
        ' the texture stored as plain roof without prefix or .dds, and FileName.dat left out.
        Assert.Equal({"castle.sg", "castle_l1", "castle_l2", "graph.bin", "roof"}, TableNames(Path.Combine(Work, "castle.sgbin"), version, built).OrderBy(Function(n) n, StringComparer.Ordinal))
        Call New SgbinUnpak().SGBINunPak(Path.Combine(Work, "castle.sgbin"), Path.Combine(Work, "out"))
        Dim folder = Path.Combine(Work, "out", "castle")
        ' Both capitalisations are replaced, Bridge by Castle and bridge by castle, inside the
        ' level file as well as in graph.bin and the .sg.
        Assert.Equal(everyByte.Concat(Bytes("Castle, castle")).Concat(everyByte).ToArray(), File.ReadAllBytes(Path.Combine(folder, "castle_l1")))
        Assert.Equal("Castle castle", File.ReadAllText(Path.Combine(folder, "graph.bin")))
        Assert.Equal("scene of the castle", File.ReadAllText(Path.Combine(folder, "castle.sg")))
        Assert.Equal(Texture, File.ReadAllBytes(Path.Combine(folder, "(DXT1)roof.dds")))
    End Sub

    <Fact>
    Public Sub RepackUnderTheSameNameKeepsTheModelFiles()
        ' Repacking under the name the model already has must leave its level files byte for byte
        ' as they were.
        Dim l1 As Byte() = Bytes(New String("."c, 87) & "Lamp, lamp")
        Put("lamp/lamp_l1", l1)
        Put("lamp/lamp_l2", Bytes("second level of the lamp"))
        Put("lamp/FileName.dat", Bytes("[SGBINinfo]" & vbCrLf & "OriginalName=lamp_l1" & vbCrLf & "OriginalNameMinMaj=Lamp" & vbCrLf))
        Repack("lamp", "lamp")

        Call New SgbinUnpak().SGBINunPak(Path.Combine(Work, "lamp.sgbin"), Path.Combine(Work, "out"))
        Assert.Equal(l1, File.ReadAllBytes(Path.Combine(Work, "out", "lamp", "lamp_l1")))
        Assert.Equal("second level of the lamp", File.ReadAllText(Path.Combine(Work, "out", "lamp", "lamp_l2")))
    End Sub

    <Fact>
    Public Sub RepackWithoutFileNameDatAndUnpackOfANonArchiveWriteNothing()
        ' With no FileName.dat present, the repack writes no .sgbin.
        Put("bridge/bridge_l1", Bytes("bridge"))
        Dim repack = Forms.FormSgbinRepak
        repack.Show()
        repack.TextBox1.Text = Path.Combine(Work, "bridge")
        repack.TextBox2.Text = Work
        repack.ButtonCompress.PerformClick()
        Assert.Empty(Directory.GetFiles(Work, "*.sgbin"))

        Dim unpack = Forms.FormSgbinUnpak
        unpack.Show()
        ' A file starting with RIFF is refused by the unpack, which then creates no output folder.
        unpack.TextBox1.Text = Put("fake.sgbin", Bytes("RIFF" & New String("x"c, 60)))
        unpack.TextBox2.Text = Path.Combine(Work, "out")
        unpack.ButtonDecompress.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(Work, "out")))
    End Sub

    <Fact>
    Public Sub NewNameBoxCountsDownUntilTheNameHasTheLength()
        ' The limit is set before the box shows. The OK button then displays how many characters
        ' are still missing and stays disabled until the name reaches that length: 6 when empty, 3
        ' after cas, and OK at castle.
        Forms.FormSgbinRepak.NewNameMaxLength = 6
        Dim box = Forms.InputBoxSgbinRepak
        box.Show()
        Assert.False(box.OK_Button.Enabled)
        Assert.Equal("6", box.OK_Button.Text)
        box.TextBox1.Text = "cas"
        Assert.False(box.OK_Button.Enabled)
        Assert.Equal("3", box.OK_Button.Text)
        box.TextBox1.Text = "castle"
        Assert.True(box.OK_Button.Enabled)
        Assert.Equal("OK", box.OK_Button.Text)
    End Sub
End Class
