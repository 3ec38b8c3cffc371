''' <summary>
''' Lets the user pick a source and a destination folder, then repacks the source into the
''' destination through SgbinRepak, passing a version and build number. Those numbers come from the
''' PATCH section of App.ini in the executable's folder. The Load handler reads them first, so they
''' are set before the compress button can run. Messages follow PakUnpak.langue and appear only when
''' it is French or English.
''' </summary>
Public Class FormSgbinRepak

    ''' <summary>
    ''' The ANSI form returns the count of characters copied into the buffer, without the
    ''' terminating null, which the Left calls use to cut off the space padding.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer

    ' VARIABLES GLOBALES
    ' ------------------

    Public NewNameMaxLength As Integer = 0		' longueur maximale d'un nom
    Public NewNameByUser As String = "" 			' nouvau nom donné par l'utilisateur

    Private Version As Integer
    Private Built As Integer
    Private INIfile As String = My.Application.Info.DirectoryPath & "\App.ini"

    ' LECTURE DU FICHIER DE CONFIGURATION
    ' -----------------------------------

    Public Sub charger()
        Dim NomAppli, INIentree, INIvaleur, INItempo As String
        Dim SizeINI, lg As Integer

        ' 1. Lecture du fichier de configuration de l'application
        ' demande de mémoire auprès du système pour une chaîne de 500 caractères
        INItempo = Space(500)
        SizeINI = 500

        ' déclaration de la section traitée
        NomAppli = "PATCH"

        ' le Build de l'application
        INIentree = "Version"
        ' This default is used when the file or key is missing: lg is then 1 and Version becomes
        ' 3.
        INIvaleur = "3"
        lg = GetPrivateProfileString(NomAppli, INIentree, INIvaleur, INItempo, SizeINI, INIfile)
        ' CInt throws if the stored value is not numeric, including an empty value where lg is 0.
        Version = CInt(Strings.Left(INItempo, lg))
        INIentree = "Built"
        INIvaleur = "383"
        lg = GetPrivateProfileString(NomAppli, INIentree, INIvaleur, INItempo, SizeINI, INIfile)
        Built = CInt(Strings.Left(INItempo, lg))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub ButtonCompress_Click(sender As Object, e As EventArgs) Handles ButtonCompress.Click
        Dim Sgbin As SgbinRepak
        Dim Folder1 As String = TextBox1.Text
        Dim Folder2 As String = TextBox2.Text

        ' These stay disabled until SGBINPak returns, and both branches turn them back on.
        Button1.Enabled = False
        Button2.Enabled = False
        ButtonCompress.Enabled = False

        ' Only empty text is rejected here; whether the folders exist is not checked.
        If ((Folder1 = "") Or (Folder2 = "")) Then

            If PakUnpak.langue = "French" Then
                MsgBox("Dossier source et Dossier destination ne peuvent êtres vides.", , "Attention !")
            End If

            If PakUnpak.langue = "English" Then
                MsgBox("Source folder and Destination folder can't be empty.", , "Warning !")
            End If

            Button1.Enabled = True
            Button2.Enabled = True
            ButtonCompress.Enabled = True
        Else
            Sgbin = New SgbinRepak
            ' This runs on the UI thread, so the form does not repaint until the call returns.
            Sgbin.SGBINPak(Folder1, Folder2, Version, Built)

            If PakUnpak.langue = "French" Then
                Status.Text = "Prêt !"
            End If

            If PakUnpak.langue = "English" Then
                Status.Text = "Ready !"
            End If

            ' Pending window messages are handled while the buttons are still disabled.
            Application.DoEvents()

            Button1.Enabled = True
            Button2.Enabled = True
            ButtonCompress.Enabled = True

            If PakUnpak.langue = "French" Then
                Status.Text = "Prêt !"
            End If

            If PakUnpak.langue = "English" Then
                Status.Text = "Ready !"
            End If

            ProgressBar.Value = 0
            Me.Refresh()
        End If
    End Sub

    Private Sub FormSgbinRepak_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Version and Built must be read before any compress click uses them.
        charger()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If FolderBrowserDialog2.ShowDialog() = DialogResult.OK Then
            TextBox2.Text = FolderBrowserDialog2.SelectedPath
        End If
    End Sub

End Class
