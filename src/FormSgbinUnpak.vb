''' <summary>
''' Unpacks one archive file into a folder, both picked on this form. The browse buttons copy a
''' dialog's choice into TextBox1 for the file and TextBox2 for the folder. The decompress button
''' reads both boxes and hands them to a new SgbinUnpak, and all three buttons stay disabled until
''' SGBINunPak returns.
''' </summary>
Public Class FormSgbinUnpak

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            TextBox2.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub ButtonDecompress_Click(sender As Object, e As EventArgs) Handles ButtonDecompress.Click
        Dim Sgbin As SgbinUnpak
        Dim File1 As String = TextBox1.Text
        Dim Folder2 As String = TextBox2.Text

        ' The buttons are disabled before the check, so both branches turn them back on.
        Button1.Enabled = False
        Button2.Enabled = False
        ButtonDecompress.Enabled = False

        ' Only emptiness is checked, not whether the paths exist. A warning appears only for
        ' French or English, so any other value of PakUnpak.langue, such as Silent, returns with
        ' no message.
        If ((File1 = "") Or (Folder2 = "")) Then
            If PakUnpak.langue = "French" Then
                MsgBox("Fichier source et Dossier destination ne peuvent êtres vides.", , "Attention !")
            End If

            If PakUnpak.langue = "English" Then
                MsgBox("Source file and Destination folder can't be empty.", , "Warning !")
            End If
        Else
            ' SGBINunPak shows its progress here and sets the status back to ready when it ends.
            Sgbin = New SgbinUnpak
            Sgbin.SGBINunPak(File1, Folder2)
        End If

        Button1.Enabled = True
        Button2.Enabled = True
        ButtonDecompress.Enabled = True
    End Sub

End Class
