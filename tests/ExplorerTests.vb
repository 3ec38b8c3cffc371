Imports System.Drawing

Public Class ExplorerTests
    Inherits Harness

    ''' <summary>Opens the explorer on the work folder, the main window loaded in French.</summary>
    Private Function Explorer(ParamArray settings As String()) As CitiesXL_PakUnpak.CXLdataExplorer
        ' The extra lines follow the language and explorer folder, so a test can add sections such
        ' as ExternalEditors.
        WriteIni({"[Language]", "Default=French", "[Explorateur]", "Default Folder=" & Work}.Concat(settings).ToArray())
        MainWindow()
        Dim tool = Forms.CXLdataExplorer
        tool.Show()
        Return tool
    End Function

    Private Shared Sub SelectFile(tool As CitiesXL_PakUnpak.CXLdataExplorer, name As String)
        ' Single throws unless exactly one row has the name; both Focused and Selected are set
        ' because the context menu's items depend on the focused file.
        Dim item = tool.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = name)
        item.Focused = True
        item.Selected = True
    End Sub

    <Fact>
    Public Sub TreeShowsTheFolderAndASubfolderListsItsFilesWithSizes()
        ' 2048 bytes give 2048 / 1024 = 2, hence "2 Ko"; the 4-byte notes.txt gives Math.Round(4 /
        ' 1024, 2) = 0, hence "0 Ko".
        Put("textures/roof.tga", New Byte(2047) {})
        Put("textures/notes.txt", Bytes("roof"))
        ' The empty maps folder must still appear as a child of the root.
        Directory.CreateDirectory(Path.Combine(Work, "maps"))
        Dim tool = Explorer()
        Dim root = tool.TreeView1.Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal(Work, root.Text)
        ' Sorted, as the order in which the tree lists folders is not what is checked.
        Assert.Equal({"maps", "textures"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(n) n))
        ' Selecting a node fills the file list with that folder's files and sizes.
        tool.TreeView1.SelectedNode = root.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "textures")
        Dim rows = tool.ListView1.Items.Cast(Of ListViewItem)().ToDictionary(Function(i) i.Text, Function(i) i.SubItems(1).Text)
        Assert.Equal(2, rows.Count)
        Assert.Equal((2).ToString() & " Ko", rows("roof.tga"))
        Assert.Equal(Math.Round(4 / 1024, 2).ToString() & " Ko", rows("notes.txt"))
    End Sub

    <Fact>
    Public Sub ImageIsPreviewedWithItsPixelsAndTextWithItsText()
        ' A 3 x 2 uncompressed TGA stored bottom row first, as the format's default origin is.
        Dim tga As Byte() = {0, 0, 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 3, 0, 2, 0, 24, 0,
                             0, 0, 255, 0, 255, 0, 255, 0, 0,
                             255, 255, 255, 0, 0, 0, 0, 255, 255}
        Put("roof.tga", tga)
        Put("notes.txt", Bytes("<city name='Paris'/>"))
        Dim tool = Explorer()
        tool.TreeView1.SelectedNode = tool.TreeView1.Nodes(0)
        SelectFile(tool, "roof.tga")
        Dim picture = DirectCast(tool.PictureBox1.Image, Bitmap)
        Assert.True(tool.PictureBox1.Visible)
        Assert.Equal(New Size(3, 2), picture.Size)
        ' Bitmap row 0 is the top, so these four checks fail unless the picture is turned upright
        ' from its bottom-first storage.
        Assert.Equal(Color.White.ToArgb(), picture.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.Yellow.ToArgb(), picture.GetPixel(2, 0).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(0, 1).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(2, 1).ToArgb())

        SelectFile(tool, "notes.txt")
        ' A text file hides the picture box and shows its text instead.
        Assert.False(tool.PictureBox1.Visible)
        Assert.True(tool.RichTextBox1.Visible)
        Assert.Equal("<city name='Paris'/>", tool.RichTextBox1.Text)
        ' After both menu items are clicked, the clipboard must hold the whole text.
        tool.ToolStripMenuItem1.PerformClick()
        tool.ToolStripMenuItem2.PerformClick()
        Assert.Equal("<city name='Paris'/>", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub FileMenuUnpacksTheSgbinIntoTheChosenFolderOnly()
        Put("lamp.sgbin", Sgbin("graph.bin", Bytes("graph of the lamp")))
        Dim tool = Explorer()
        tool.TreeView1.SelectedNode = tool.TreeView1.Nodes(0)
        ' Before a file has the focus, the menu opens with both items disabled.
        tool.ContextMenuStrip1.Show(tool.ListView1, Point.Empty)
        Assert.False(tool.ContextMenuStrip1.Items(0).Enabled OrElse tool.ContextMenuStrip1.Items(1).Enabled)
        tool.ContextMenuStrip1.Close()

        SelectFile(tool, "lamp.sgbin")
        tool.ContextMenuStrip1.Show(tool.ListView1, Point.Empty)
        Assert.True(tool.ContextMenuStrip1.Items(0).Enabled)
        tool.ContextMenuStrip1.Close()
        Dim out = Path.Combine(Work, "out")
        ' The dialog is preset to out, which must exist; Answering(False) accepts it, and the
        ' archive unpacks into a subfolder named after it without its extension.
        tool.FolderBrowserDialog2.SelectedPath = out
        Directory.CreateDirectory(out)
        Answering(False, AddressOf tool.MenuItem1.PerformClick)
        Assert.Equal("graph of the lamp", File.ReadAllText(Path.Combine(out, "lamp", "graph.bin")))
        Directory.Delete(out, True)
        ' Cancelling the dialog must create nothing, so out, deleted just before, is still absent.
        Answering(True, AddressOf tool.MenuItem1.PerformClick)
        Assert.False(Directory.Exists(out))
    End Sub

    <Fact>
    Public Sub EditorItemRunsTheTextEditorWithTheFilePath()
        Dim editor = Path.Combine(Work, "editor.sh")
        ' The script writes its first argument, the path it was given, into the work folder's file
        ' opened.
        Recorder(editor, "$1")
        Dim notes = Put("maps/notes.txt", Bytes("notes"))
        Dim tool = Explorer("[ExternalEditors]", "Text Editor=" & editor)
        ' maps is the root's only subfolder, so it is node 0.
        tool.TreeView1.SelectedNode = tool.TreeView1.Nodes(0).Nodes(0)
        SelectFile(tool, "notes.txt")
        tool.MenuItem2.PerformClick()
        Assert.Equal(notes, Recorded())
    End Sub
End Class
