''' <summary>
''' A form that picks a source file and an output file and passes them to LVLRePak.Pak. The Version
''' and Built numbers passed along are read from App.ini when the form loads. The interface language
''' is read at the same time. The buttons are disabled during the run and re-enabled afterward, and
''' the status text and progress bar are then reset.
''' </summary>
Public Class LVLcreate
    Public langue As String
    Dim Version As Integer : Dim Built As Integer
    'INI file
    Dim INIfile As String = My.Application.Info.DirectoryPath & "\" & "App.ini"

    ''' <summary>
    ''' The ANSI Windows call copies the value into the caller's buffer and returns the number of
    ''' characters it wrote. It falls back to sDefault when the key or the file is missing.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            TextBox2.Text = SaveFileDialog1.FileName
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim RePak As LVLRePak
        Dim SRCfile As String = TextBox1.Text
        Dim DESTfile As String = TextBox2.Text

        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False

        ' Either path being blank shows a warning and restores the buttons without packing. No
        ' message appears if langue is neither French nor English.
        If SRCfile = "" Or DESTfile = "" Then
            If langue = "French" Then MsgBox("Fichier source et Fichier de sortie ne peuvent êtres vides.", MsgBoxStyle.OkOnly, "Attention !")
            If langue = "English" Then MsgBox("Source file and Output file can't be empty.", MsgBoxStyle.OkOnly, "Warning !")
            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
        Else
            RePak = New LVLRePak()
            ' Version and Built come from LVLcreate_Load. If that handler had not run, both would
            ' still be 0.
            RePak.Pak(SRCfile, DESTfile, Version, Built)
            ' DoEvents lets pending window messages run before the controls are reset.
            Application.DoEvents()

            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
            If langue = "French" Then Status.Text = "Prêt !"
            If langue = "English" Then Status.Text = "Ready !"
            ProgressBar.Value = 0
            Me.Refresh()
        End If
    End Sub

    Private Sub LVLcreate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Vérification du fichier INI
        Dim INIresult As Integer
        Dim strResult As String
        Dim strSize As Integer

        ' The buffer is pre-filled with 500 spaces so the native call has room to write. strSize
        ' must not exceed this length.
        strResult = Space(500)
        strSize = 500
        'INI file
        'Récupération du fichier de langue par défaut.
        INIresult = GetPrivateProfileString("PATCH", "Version", "3", strResult, strSize, INIfile)
        ' Left keeps only the characters the call wrote, and the string is then converted
        ' implicitly to Integer. The default is 3.
        Version = Strings.Left(strResult, INIresult)

        INIresult = GetPrivateProfileString("PATCH", "Built", "383", strResult, strSize, INIfile)
        ' The default for Built is 383 when the INI has no value.
        Built = Strings.Left(strResult, INIresult)

        INIresult = GetPrivateProfileString("Language", "Default", "French", strResult, strSize, INIfile)
        ' The language defaults to French. Only French and English have message text in this form.
        langue = Strings.Left(strResult, INIresult)
    End Sub
    Private Sub ProgressBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
