''' <summary>
''' Hands a source folder and a destination folder to UnpakALL.UnPakGame. The source box starts from
''' App.ini when the form loads, and both boxes can be changed through folder dialogs. The
''' decompress button disables all three buttons until the call returns, then puts the status text
''' back to ready and empties the progress bar.
''' </summary>
Public Class UnpakFullGame

    Private INIfile As String = My.Application.Info.DirectoryPath & "\App.ini"

    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer

    ''' <summary>
    ''' The game's archives are looked for first in the PAKS folder of the settings file.
    ''' </summary>
    Private Sub UnpakFullGame_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Buf As String = Space(500)
        ' The default is empty, so when App.ini has no such key Ret is 0 and the box is left
        ' empty.
        Dim Ret As Integer = GetPrivateProfileString("PaksFolder", "Default Folder", "", Buf, 500, INIfile)
        TextBox1.Text = Strings.Left(Buf, Ret)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Only this dialog is given a starting folder, the source box's current one; the
        ' destination dialog gets none here.
        FolderBrowserDialog1.SelectedPath = TextBox1.Text
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If FolderBrowserDialog2.ShowDialog() = DialogResult.OK Then
            TextBox2.Text = FolderBrowserDialog2.SelectedPath
        End If
    End Sub

    Private Sub ButtonDecompress_Click(sender As Object, e As EventArgs) Handles ButtonDecompress.Click
        Dim Folder1 As String = TextBox1.Text
        Dim Folder2 As String = TextBox2.Text

        ' The buttons are disabled before the check, so both branches turn them back on.
        Button1.Enabled = False
        Button2.Enabled = False
        ButtonDecompress.Enabled = False

        ' Only emptiness is checked; the warning and the ready text below appear only for French
        ' or English, so other language values show neither.
        If ((Folder1 = "") Or (Folder2 = "")) Then
            If PakUnpak.langue = "French" Then
                MsgBox("Dossier source et Dossier destination ne peuvent êtres vides.", , "Attention !")
            End If

            If PakUnpak.langue = "English" Then
                MsgBox("Source folder and Destination folder can't be empty.", , "Warning !")
            End If
        Else
            Dim Unpack As New UnpakALL
            Unpack.UnPakGame(Folder1, Folder2)

            If PakUnpak.langue = "French" Then
                StatusForm2.Text = "Prêt !"
            End If

            If PakUnpak.langue = "English" Then
                StatusForm2.Text = "Ready !"
            End If
            ProgressBar1.Value = 0
        End If

        Button1.Enabled = True
        Button2.Enabled = True
        ButtonDecompress.Enabled = True
    End Sub

End Class
