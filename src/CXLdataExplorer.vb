''' <summary>
''' Browses folders in a tree, lists the files of the selected folder with their sizes, and previews
''' image or text files. On load, charger reads the start folder and the two external editor
''' commands from App.ini, then builds a tree with that folder as its single root. Subfolders are
''' filled one level ahead: selecting or expanding a node fills the children of its child nodes, and
''' selecting also sets StartFolderList and refills the file list. The file list's selection drives
''' the preview, and the context menus open the focused file in an external editor, unpack a .sgbin
''' file into a chosen folder, or copy and select preview text. Each handler rebuilds the file path
''' from the selected node's FullPath plus the focused item's text.
''' </summary>
Public Class CXLdataExplorer
    ''' <summary>
    ''' Bitmap currently shown in PictureBox1; the selection handler disposes it through
    ''' PictureBox1.Image before loading the next one.
    ''' </summary>
    Private m_bmp As System.Drawing.Bitmap
    ''' <summary>
    ''' Startfolder is the tree's root path; StartFolderList is the folder whose files the list
    ''' shows, replaced on every node selection.
    ''' </summary>
    Dim Startfolder As String = "c:\"
    Dim StartFolderList As String = "c:\"
    Dim ExplorerDefaultFolder As String
    Dim ImageEditor As String
    Dim TextEditor As String
    ''' <summary>
    ''' App.ini is looked up in the executable's folder, not the working directory.
    ''' </summary>
    Dim INIfile As String = My.Application.Info.DirectoryPath & "\App.ini"

    ''' <summary>
    ''' The ANSI API copies the value, or the default when the key or file is missing, into the
    ''' buffer and returns the number of characters copied, not counting the terminating null.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer
    ''' <summary>
    ''' The same 500-space buffer is reused for every key, so each value is cut with Left(Buf, Ret)
    ''' to drop whatever is left over from earlier reads; for a missing key the default "c:\" is
    ''' copied, Ret is 3 and Left gives "c:\". LoadTree comes last because it needs Startfolder set
    ''' here.
    ''' </summary>
    Sub charger()
        Dim Ret As Integer
        Dim Buf As String
        Buf = Space(500)
        Dim BufSize As Integer
        BufSize = 500
        'Récupération dossier explorateur dans App.ini
        Ret = GetPrivateProfileString("Explorateur", "Default Folder", "c:\", Buf, BufSize, INIfile)
        ExplorerDefaultFolder = Microsoft.VisualBasic.Left(Buf, Ret)
        Startfolder = ExplorerDefaultFolder
        'Récupération Editeurs
        'editeur Image
        Ret = GetPrivateProfileString("ExternalEditors", "Image Editor", "mspaint.exe", Buf, BufSize, INIfile)
        ImageEditor = Microsoft.VisualBasic.Left(Buf, Ret)
        'editeur texte
        Ret = GetPrivateProfileString("ExternalEditors", "Text Editor", "notepad.exe", Buf, BufSize, INIfile)
        TextEditor = Microsoft.VisualBasic.Left(Buf, Ret)
        LoadTree()
    End Sub
    ''' <summary>
    ''' Decodes with Encoding.Default, so text previews use the platform's default encoding whatever
    ''' the file's own encoding is.
    ''' </summary>
    Function bytesToString(ByVal bytes As Byte()) As String
        Dim ENG As System.Text.Encoding = System.Text.Encoding.Default
        Return ENG.GetString(bytes)
    End Function
    ''' <summary>
    ''' Replaces the node's children with one node per subfolder, named by its last path segment.
    ''' When access is denied the children are already cleared, so the node shows none; other IO
    ''' exceptions propagate to the caller.
    ''' </summary>
    Private Sub Explorer(ByVal node As TreeNode)
        Try
            'Pour supprimer d'abord tous les sous noeuds possibles
            node.Nodes.Clear()
            'Puis recréer ces sous noeuds
            Dim folder As String
            For Each folder In IO.Directory.GetDirectories(node.FullPath)
                node.Nodes.Add(System.IO.Path.GetFileName(folder))
            Next
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub
    ''' <summary>
    ''' The root node's text is the full start path, so every descendant's FullPath is an absolute
    ''' folder path. Only the root's direct children are filled here.
    ''' </summary>
    Private Sub LoadTree()
        TreeView1.ImageList = TreeNodeImageList
        TreeView1.Nodes.Clear()
        TreeView1.Nodes.Add(Startfolder)
        Explorer(TreeView1.Nodes(0))
    End Sub
    ''' <summary>
    ''' Lists top-level files of StartFolderList only, with size in kilobytes rounded to two
    ''' decimals; for example 1536 bytes gives 1.5. When PakUnpak.langue is neither "French" nor
    ''' "English", no size subitem is added. Access denied stops the loop, leaving the list partly
    ''' filled.
    ''' </summary>
    Private Sub AfficherListe()
        ListView1.ContextMenuStrip = ContextMenuStrip1
        ListView1.Items.Clear()
        ListView1.AllowColumnReorder = True
        ListView1.GridLines = True
        ListView1.FullRowSelect = True
        Try
            Dim lstfile As ListViewItem
            Dim x As String
            ' f is untyped, so f.name and f.length are resolved late, at run time.
            Dim f
            For Each x In My.Computer.FileSystem.GetFiles(StartFolderList, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                lstfile = New ListViewItem
                f = My.Computer.FileSystem.GetFileInfo(x)
                lstfile.Text = f.name
                If PakUnpak.langue = "French" Then
                    lstfile.SubItems.Add(Math.Round((f.length / 1024), 2) & " Ko")
                End If
                If PakUnpak.langue = "English" Then
                    lstfile.SubItems.Add(Math.Round((f.length / 1024), 2) & " Kb")
                End If
                ListView1.Items.Add(lstfile)
            Next
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub


    ''' <summary>
    ''' The previous image is disposed before anything else, so the preview is emptied even when the
    ''' method exits early.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If Not Me.PictureBox1.Image Is Nothing Then
            Me.PictureBox1.Image.Dispose()
            Me.PictureBox1.Image = Nothing
        End If

        Dim nomfichier As String = ""
        m_bmp = Nothing
        ' Reloading the tree or clearing the list leaves no selected folder or focused file.
        If TreeView1.SelectedNode Is Nothing OrElse ListView1.FocusedItem Is Nothing Then Exit Sub
        nomfichier = TreeView1.SelectedNode.FullPath & "\" & ListView1.FocusedItem.Text
        Dim extension = My.Computer.FileSystem.GetFileInfo(nomfichier).Extension.ToLower
        ' Zero-length files skip both previews and leave the controls' visibility as it was.
        If Not FileLen(nomfichier) = 0 Then
            'Editeur Images
            If extension = ".jpg" Or extension = ".png" Or extension = ".tga" Or extension = ".dds" Or extension = ".bmp" Or extension = ".psd" Then
                PictureBox1.Visible = True
                RichTextBox1.Visible = False
                PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
                ' DevIL is used so that formats such as .tga, .dds and .psd load as a Bitmap.
                m_bmp = DevIL.DevIL.LoadBitmap(nomfichier)
                ' Large images are scaled to fit and smaller ones stay centred; an 800x400 image
                ' is Zoomed because its width exceeds 620.
                If m_bmp.Height > 614 Then
                    PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                ElseIf m_bmp.Width > 620 Then
                    PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                End If
                ContextMenuStrip1.Items(1).Enabled = False
                PictureBox1.Image = m_bmp
            Else
                PictureBox1.Visible = False
                m_bmp = Nothing
            End If

            'Editeur de Texte
            If extension = ".xml" Or extension = ".cfg" Or extension = ".actor" Or extension = ".class" Or extension = ".layout" _
            Or extension = ".saynette" Or extension = ".mission" Or extension = ".report" Or extension = ".dat" Or extension = ".data" _
            Or extension = ".master" Or extension = ".lua" Or extension = ".fx" Or extension = ".ini" Or extension = ".m3u" _
             Or extension = ".txt" Or extension = ".de" Or extension = ".fr" Or extension = ".en" Then
                PictureBox1.Visible = False
                RichTextBox1.Visible = True
                RichTextBox1.Multiline = True
                RichTextBox1.ContextMenuStrip = ContextMenuStrip2
                Dim strread As System.IO.FileStream = New System.IO.FileStream(nomfichier, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' An upper bound of FileLen - 1 gives exactly FileLen bytes, and the single Read
                ' below fills the whole array.
                Dim bytesrec(0 To FileLen(nomfichier) - 1) As Byte
                strread.Read(bytesrec, 0, FileLen(nomfichier))
                RichTextBox1.Text = bytesToString(bytesrec)
                strread.Close()
                strread.Dispose()
            Else
                RichTextBox1.Visible = False
                RichTextBox1.Text = ""
            End If
        End If
    End Sub
    Private Sub FormExplorateur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger()
    End Sub
    ''' <summary>
    ''' Filling the grandchildren lets each newly shown child display an expand glyph when it has
    ''' subfolders.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim noeud As TreeNode
        For Each noeud In e.Node.Nodes
            Explorer(noeud)
        Next
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim noeud As TreeNode
        For Each noeud In e.Node.Nodes
            Explorer(noeud)
        Next
        ' From here the file list shows the selected folder. SelectedImageIndex is a TreeView-wide
        ' setting, not a per-node one.
        StartFolderList = TreeView1.SelectedNode.FullPath
        TreeView1.SelectedImageIndex = 1
        AfficherListe()
    End Sub

    ''' <summary>
    ''' Only OK replaces the root. The list is cleared because its folder may no longer be in the
    ''' tree.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
            Startfolder = FolderBrowserDialog1.SelectedPath
            LoadTree()
            TreeView1.Refresh()
            ListView1.Items.Clear()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

    ''' <summary>
    ''' Item 0 (unpack) is enabled only for .sgbin files and item 1 (external edit) only for the
    ''' preview extensions. Both are reset on every opening, which also undoes the disable done when
    ''' an image is previewed.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ContextMenuStrip1.Items(0).Enabled = False
        ContextMenuStrip1.Items(1).Enabled = False
        ' With no file focused yet, both items stay disabled.
        If TreeView1.SelectedNode Is Nothing OrElse ListView1.FocusedItem Is Nothing Then Exit Sub
        Dim nomfichier As String = ""
        nomfichier = TreeView1.SelectedNode.FullPath & "\" & ListView1.FocusedItem.Text
        Dim extension = My.Computer.FileSystem.GetFileInfo(nomfichier).Extension.ToLower
        If extension = ".jpg" Or extension = ".png" Or extension = ".tga" Or extension = ".dds" Or extension = ".bmp" Or extension = ".psd" Or _
        extension = ".layout" Or extension = ".saynette" Or extension = ".mission" Or extension = ".report" Or extension = ".dat" Or extension = ".data" _
            Or extension = ".master" Or extension = ".lua" Or extension = ".fx" Or extension = ".ini" Or extension = ".m3u" _
             Or extension = ".txt" Or extension = ".de" Or extension = ".fr" Or extension = ".en" _
             Or extension = ".xml" Or extension = ".cfg" Or extension = ".actor" Or extension = ".class" Then
            ContextMenuStrip1.Items(1).Enabled = True
        End If
        If extension = ".sgbin" Then
            ContextMenuStrip1.Items(0).Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The editor is chosen by extension: ImageEditor for image types, TextEditor for the text
    ''' types. Shell runs the INI value as a command line with the quoted path appended. Zero-length
    ''' files launch nothing.
    ''' </summary>
    Private Sub EditionEditeurExterneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim nomfichier As String = ""
        ' The editor is another program, so the path it gets uses the platform's separator.
        nomfichier = (TreeView1.SelectedNode.FullPath & "\" & ListView1.FocusedItem.Text).Replace("\", IO.Path.DirectorySeparatorChar)
        Dim extension = My.Computer.FileSystem.GetFileInfo(nomfichier).Extension.ToLower
        If Not FileLen(nomfichier) = 0 Then
            'Editeur Images
            If extension = ".jpg" Or extension = ".png" Or extension = ".tga" Or extension = ".dds" Or extension = ".bmp" Or extension = ".psd" Then
                ' The file path is quoted so paths with spaces reach the editor as one argument.
                Dim command As String = ImageEditor & " """ & nomfichier & """"
                Shell(command, vbNormalFocus)
            End If

            'Editeur de Texte
            If extension = ".xml" Or extension = ".cfg" Or extension = ".actor" Or extension = ".class" Or extension = ".layout" _
            Or extension = ".saynette" Or extension = ".mission" Or extension = ".report" Or extension = ".dat" Or extension = ".data" _
            Or extension = ".master" Or extension = ".lua" Or extension = ".fx" Or extension = ".ini" Or extension = ".m3u" _
             Or extension = ".txt" Or extension = ".de" Or extension = ".fr" Or extension = ".en" Then
                Dim command As String = TextEditor & " """ & nomfichier & """"
                Shell(command, vbNormalFocus)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the folder dialog ends the method before anything is unpacked. Repertoire stays
    ''' empty only when SelectedPath is Nothing.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim Sgbin As New SgbinUnpak
        Dim sgbinfile As String = ""
        Dim Repertoire As String = ""
        sgbinfile = TreeView1.SelectedNode.FullPath & "\" & ListView1.FocusedItem.Text
        If FolderBrowserDialog2.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If Not FolderBrowserDialog2.SelectedPath Is Nothing Then
            Repertoire = FolderBrowserDialog2.SelectedPath
        End If
        Sgbin.SGBINunPak(sgbinfile, Repertoire)
    End Sub

    ''' <summary>
    ''' The clipboard is cleared first, so copying with nothing selected leaves it empty.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Clipboard.Clear()
        If RichTextBox1.SelectedText <> "" Then
            Clipboard.SetText(RichTextBox1.SelectedText)
        End If
    End Sub

    ''' <summary>
    ''' Focus comes first so the selection is visible in the box.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        RichTextBox1.Focus()
        RichTextBox1.SelectAll()
    End Sub



End Class
