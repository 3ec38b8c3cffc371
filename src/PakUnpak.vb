''' <summary>
''' Main window that packs a folder into a patch file and unpacks a patch file into a folder, and
''' opens the program's other tool windows from its menu. charger runs on Load and reads default
''' paths, the patch version and build numbers, and the interface language from an INI file beside
''' the executable, then fills the four path boxes. The browse buttons keep the four remembered
''' paths in step with their text boxes. The compress and decompress buttons read the boxes, check
''' them, pass them to RePak or Unpak, and keep all six buttons disabled while that runs. Messages
''' and status text appear only when the language is French or English.
''' </summary>
Public Class PakUnpak

    ''' <summary>
    ''' The INI file sits in the executable's folder, so every read in charger depends on that
    ''' folder, not on the current directory.
    ''' </summary>
    Dim INIfile As String = My.Application.Info.DirectoryPath & "\App.ini"
    ''' <summary>
    ''' Set by charger. Each message branch compares it to exactly "French" or "English", so any
    ''' other value shows no text and lets the window close without asking.
    ''' </summary>
    Public langue As String

    ''' <summary>
    ''' The four fields below remember the last path chosen for each text box, and each browse
    ''' dialog opens there. They start from the INI values and are only kept in memory here.
    ''' </summary>
    Private CompDefaultSourceFolder As String
    Private CompDefaultFichierSortie As String
    Private DecompDefaultFichierSource As String
    Private DecompDefaultDestinationFolder As String
    ''' <summary>
    ''' Version and Built are read from the PATCH section, with defaults of 3 and 383, and are
    ''' passed unchanged to RePak.Pak.
    ''' </summary>
    Private Version As Integer
    Private Built As Integer

    ''' <summary>
    ''' This is the ANSI entry point. It copies the value, or sDefault when the key or file is
    ''' missing, into sReturnedString and returns the number of characters copied, not counting the
    ''' terminating null.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer

    Public Sub charger()
        Dim NomAssembly As String

        'Récupération des informations du programme
        If My.Application.Info.Title <> "" Then
            NomAssembly = My.Application.Info.Title
        Else
            NomAssembly = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        'Titre de la fenêtre
        Me.Text = String.Format(NomAssembly & " - citiesxl.fansite.example")

        'Lecture fichier INI
        Dim strbuffer As String
        Dim lentotal, lencourant As Integer

        ' The same 500-space buffer is reused for every key, so the call can write at most 499
        ' characters plus the null. Each read cuts the buffer with Left and the returned length,
        ' which removes leftover text from earlier, longer values.
        strbuffer = Space(500)
        lentotal = 500
        ' Example: a stored value of C:\Mods\City returns 12, and Left keeps those 12 characters.
        ' A missing key copies "c:\" and returns 3.
        lencourant = GetPrivateProfileString("DefaultPaths", "Compression Source Folder", "c:\", strbuffer, lentotal, INIfile)
        CompDefaultSourceFolder = Microsoft.VisualBasic.Left(strbuffer, lencourant)
        TextBox1.Text = CompDefaultSourceFolder

        lencourant = GetPrivateProfileString("DefaultPaths", "Compression Fichier Sortie", "c:\", strbuffer, lentotal, INIfile)
        CompDefaultFichierSortie = Microsoft.VisualBasic.Left(strbuffer, lencourant)
        ' Only the text box gets a file name appended. CompDefaultFichierSortie keeps the bare
        ' folder; Button2 sets it to the folder of the chosen file.
        TextBox2.Text = CompDefaultFichierSortie & "\MOD_default.patch"

        lencourant = GetPrivateProfileString("DefaultPaths", "Decompression Fichier Source", "c:\", strbuffer, lentotal, INIfile)
        DecompDefaultFichierSource = Microsoft.VisualBasic.Left(strbuffer, lencourant)
        TextBox3.Text = DecompDefaultFichierSource

        lencourant = GetPrivateProfileString("DefaultPaths", "Decompression Destination Folder", "c:\", strbuffer, lentotal, INIfile)
        DecompDefaultDestinationFolder = Microsoft.VisualBasic.Left(strbuffer, lencourant)
        TextBox4.Text = DecompDefaultDestinationFolder

        lencourant = GetPrivateProfileString("PATCH", "Version", "3", strbuffer, lentotal, INIfile)
        ' The text is converted to Integer by Visual Basic's implicit conversion, so a value such
        ' as "3" becomes 3.
        Version = Microsoft.VisualBasic.Left(strbuffer, lencourant)

        lencourant = GetPrivateProfileString("PATCH", "Built", "383", strbuffer, lentotal, INIfile)
        Built = Microsoft.VisualBasic.Left(strbuffer, lencourant)

        lencourant = GetPrivateProfileString("Language", "Default", "French", strbuffer, lentotal, INIfile)
        ' Read last, so langue is empty until Load has run charger.
        langue = Microsoft.VisualBasic.Left(strbuffer, lencourant)
    End Sub


    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No sets e.Cancel and keeps the window open. For any language other than these
        ' two, e.Cancel is left as it is and the window closes.
        If langue = "French" Then
            e.Cancel = MsgBox("Souhaitez-vous vraiment quitter le programme?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No
        End If
        If langue = "English" Then
            e.Cancel = MsgBox("Do you really want to quit?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The result of ShowDialog is not checked. After Cancel, SelectedPath still holds the
        ' folder set here, so TextBox1 is reset to the remembered folder and any typed text is
        ' replaced.
        FolderBrowserDialog1.SelectedPath = CompDefaultSourceFolder
        FolderBrowserDialog1.ShowDialog()
        If FolderBrowserDialog1.SelectedPath Is Nothing Then
        Else
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
        End If
        CompDefaultSourceFolder = TextBox1.Text
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Opens in the remembered folder. The text box may also hold a file name, but only the
        ' bare folder is kept in this field.
        SaveFileDialog1.InitialDirectory = CompDefaultFichierSortie
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox2.Text = SaveFileDialog1.FileName
            ' The folder of the chosen file becomes the default folder.
            CompDefaultFichierSortie = IO.Path.GetDirectoryName(TextBox2.Text)
        Else
            ' Cancelling discards any earlier choice and falls back to the default folder with
            ' the file name of the start.
            TextBox2.Text = CompDefaultFichierSortie & "\MOD_default.patch"
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub ButtonCompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCompress.Click
        Dim sourcedossier As String
        Dim fichiersortie As String

        sourcedossier = TextBox1.Text
        fichiersortie = TextBox2.Text

        ' All six buttons are disabled so that no second pack, unpack or browse can start during
        ' the run. Each exit path below enables all six again.
        Button3.Enabled = False
        Button4.Enabled = False
        ButtonDecompress.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False
        ButtonCompress.Enabled = False

        ' Or evaluates both sides, which is harmless here because both are plain string
        ' comparisons.
        If sourcedossier = "" Or fichiersortie = "" Then
            If langue = "French" Then
                MsgBox("Dossier source et Fichier de sortie ne peuvent êtres vides.", , "Attention !")
            End If
            If langue = "English" Then
                MsgBox("Source folder and Output file can't be empty.", , "Warning !")
            End If
            Button3.Enabled = True
            Button4.Enabled = True
            ButtonDecompress.Enabled = True
            Button1.Enabled = True
            Button2.Enabled = True
            ButtonCompress.Enabled = True
            Exit Sub
        End If

        ' InStr returns 0 when the text is absent, so the path must contain a separator followed
        ' by "data". Example: C:\Mod\data passes and C:\Mod is refused. C:\Mod\database also
        ' passes, because only the substring is tested.
        If InStr(sourcedossier, IO.Path.DirectorySeparatorChar & "data") = 0 Then
            If langue = "French" Then
                MsgBox("Il n'y a pas de dossier data à compresser !", , "Attention !")
            End If
            If langue = "English" Then
                MsgBox("There is no data folder to compress !", , "Warning !")
            End If
            Button3.Enabled = True
            Button4.Enabled = True
            ButtonDecompress.Enabled = True
            Button1.Enabled = True
            Button2.Enabled = True
            ButtonCompress.Enabled = True
            Exit Sub
        End If

        ' Pack runs on the UI thread and returns only when it has finished. It receives the folder
        ' and file exactly as typed, plus the Version and Built values read from the INI.
        Dim Recre As New RePak
        Recre.Pak(sourcedossier, fichiersortie, Version, Built)

        ' Pending window messages, including clicks made during the run, are handled here while
        ' the buttons are still disabled.
        Application.DoEvents()

        Button3.Enabled = True
        Button4.Enabled = True
        ButtonDecompress.Enabled = True
        Button1.Enabled = True
        Button2.Enabled = True
        ButtonCompress.Enabled = True
        If langue = "French" Then
            Status.Text = "Prêt !"
        End If
        If langue = "English" Then
            Status.Text = "Ready !"
        End If
        ' Resets the progress bar and redraws the form at once, so the next run starts from an
        ' empty bar.
        ProgressBar.Value = 0
        Me.Refresh()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Cancel puts the remembered file back in TextBox3, so the box never keeps an edited but
        ' unconfirmed path.
        OpenFileDialog1.InitialDirectory = DecompDefaultFichierSource
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox3.Text = OpenFileDialog1.FileName
        Else
            TextBox3.Text = DecompDefaultFichierSource
        End If
        DecompDefaultFichierSource = TextBox3.Text
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Same pattern as Button1: after Cancel the preset folder is written back into TextBox4.
        FolderBrowserDialog3.SelectedPath = DecompDefaultDestinationFolder
        FolderBrowserDialog3.ShowDialog()
        If FolderBrowserDialog3.SelectedPath Is Nothing Then
        Else
            TextBox4.Text = FolderBrowserDialog3.SelectedPath
        End If
        DecompDefaultDestinationFolder = TextBox4.Text
    End Sub

    Private Sub ButtonDecompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDecompress.Click
        Dim destfolder As String
        Dim pakfile As String

        destfolder = TextBox4.Text
        pakfile = TextBox3.Text

        Button3.Enabled = False
        Button4.Enabled = False
        ButtonDecompress.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False
        ButtonCompress.Enabled = False

        ' This is read as (empty Or empty) OrElse missing, so File.Exists runs only when both
        ' boxes hold text. A path to a file that does not exist also gets this message.
        If pakfile = "" Or destfolder = "" OrElse Not IO.File.Exists(pakfile) Then
            If langue = "French" Then
                MsgBox("Fichier source et Dossier destination ne peuvent êtres vides.", , "Attention !")
            End If
            If langue = "English" Then
                MsgBox("File source and Destination folder can't be empty.", , "Warning !")
            End If
            Button3.Enabled = True
            Button4.Enabled = True
            ButtonDecompress.Enabled = True
            Button1.Enabled = True
            Button2.Enabled = True
            ButtonCompress.Enabled = True
            Exit Sub
        End If

        ' UnPak receives the source file and the destination folder and, like Pack, runs
        ' synchronously before the buttons are enabled again.
        Dim DeRecre As New Unpak
        DeRecre.UnPak(pakfile, destfolder)

        Application.DoEvents()

        Button3.Enabled = True
        Button4.Enabled = True
        ButtonDecompress.Enabled = True
        Button1.Enabled = True
        Button2.Enabled = True
        ButtonCompress.Enabled = True
        If langue = "French" Then
            Status.Text = "Prêt !"
        End If
        If langue = "English" Then
            Status.Text = "Ready !"
        End If
        ProgressBar.Value = 0
        Me.Refresh()
    End Sub

    Private Sub ProgressBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub StatusStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

    End Sub

    Private Sub ÀproposdeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÀproposdeToolStripMenuItem.Click
        aPropos.ShowDialog()
    End Sub

    Private Sub QuitterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitterToolStripMenuItem.Click
        If langue = "French" Then
            Dim reponse
            ' The End statement stops the program at once, so the question is asked only here and
            ' FormClosing does not ask it again. Answering No leaves everything as it was.
            reponse = MsgBox("Souhaitez-vous vraiment quitter le programme?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If reponse = MsgBoxResult.Yes Then
                End
            Else
            End If
        End If
        If langue = "English" Then
            Dim reponse
            reponse = MsgBox("Do you really want to quit?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If reponse = MsgBoxResult.Yes Then
                End
            Else
            End If
        End If
    End Sub

    Private Sub OpenFileDialog2_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    Private Sub AideToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AideToolStripMenuItem1.Click
        ' The page path is built from the startup folder. It is opened only when langue is French
        ' or English, and is passed to the shell, which opens it with the default handler for
        ' .html files.
        Dim helpfile As String = IO.Path.Combine(Application.StartupPath, "Aide", "French.html")
        If langue = "French" Then
            Process.Start(helpfile)
        End If
        If langue = "English" Then
            Process.Start(helpfile)
        End If
    End Sub

    Private Sub DécompresserToutCitiesXLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DécompresserToutCitiesXLToolStripMenuItem.Click
        ' Show is modeless, so this window stays usable. The tool windows opened below with
        ' ShowDialog block it until they are closed.
        UnpakFullGame.Show()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Options.ShowDialog()
    End Sub

    Private Sub AideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AideToolStripMenuItem.Click

    End Sub

    Private Sub ExplorateurToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExplorateurToolStripMenuItem.Click
        CXLdataExplorer.Show()
    End Sub

    Private Sub SGBINUnpakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGBINUnpakToolStripMenuItem.Click
        FormSgbinUnpak.ShowDialog()
    End Sub

    Private Sub SGBINRepakToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGBINRepakToolStripMenuItem.Click
        FormSgbinRepak.ShowDialog()
    End Sub

    Private Sub CompresserUnFichierLVLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompresserUnFichierLVLToolStripMenuItem.Click
        LVLcreate.ShowDialog()
    End Sub

    Private Sub VilleExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VilleExportToolStripMenuItem.Click
        Cityexport.ShowDialog()
    End Sub

    Private Sub VilleImportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VilleImportToolStripMenuItem.Click
        CityImport.ShowDialog()
    End Sub

    Private Sub VérifierLesMisesÀJourToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VérifierLesMisesÀJourToolStripMenuItem.Click
        ' Opens the update page for the current language in the default browser. No page opens for
        ' any other language.
        If langue = "French" Then
            Process.Start("http://www.fansite.example/citiesxl/pakunpak/French.html")
        End If
        If langue = "English" Then
            Process.Start("http://www.fansite.example/citiesxl/pakunpak/English.html")
        End If
    End Sub

End Class
