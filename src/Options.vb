''' <summary>
''' Shows and edits the settings kept in App.ini beside the program. Reglages gives one row per
''' setting, and the load and OK handlers walk the same rows. Loading fills each box from its key;
''' OK writes each box back and has the main window reload the file. Cancel closes without writing
''' anything.
''' </summary>
Public Class Options

    Private INIfile As String = My.Application.Info.DirectoryPath & "\App.ini"

    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sString As String, ByVal sFileName As String) As Integer

    ''' <summary>
    ''' Each setting the program reads: the box that shows it, its section and key in App.ini, and
    ''' the default that the forms reading it use.
    ''' </summary>
    Private Function Reglages() As Object()()
        ' Column 0 is the control, 1 the section, 2 the key and 3 the default; Options_Load and
        ' OK_Button_Click both index rows this way, so a row added here is both loaded and saved.
        Return New Object()() { _
            New Object() {ComboBoxLangue, "Language", "Default", "French"}, _
            New Object() {TextBox1, "DefaultPaths", "Compression Source Folder", "c:\"}, _
            New Object() {TextBox2, "DefaultPaths", "Compression Fichier Sortie", "c:\"}, _
            New Object() {TextBox3, "DefaultPaths", "Decompression Fichier Source", "c:\"}, _
            New Object() {TextBox4, "DefaultPaths", "Decompression Destination Folder", "c:\"}, _
            New Object() {TextBox5, "Explorateur", "Default Folder", "c:\"}, _
            New Object() {TextBox6, "SaveGame", "Default Folder", "c:\"}, _
            New Object() {TextBox7, "PaksFolder", "Default Folder", ""}, _
            New Object() {TextBox8, "ExternalEditors", "Image Editor", "mspaint.exe"}, _
            New Object() {TextBox9, "ExternalEditors", "Text Editor", "notepad.exe"}, _
            New Object() {TextBox10, "PATCH", "Version", "3"}, _
            New Object() {TextBox11, "PATCH", "Built", "383"}}
    End Function

    Private Sub Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Buf As String = Space(500)
        Dim Ret As Integer
        For Each Reglage As Object() In Reglages()
            ' The call writes the value, or the row's default when the key is absent, into Buf and
            ' returns its length; Left keeps that many characters, so "French" gives Ret 6 and
            ' none of the padding.
            Ret = GetPrivateProfileString(Reglage(1), Reglage(2), Reglage(3), Buf, 500, INIfile)
            ' Reglage(0) is typed Object, so Text is bound at run time and one line serves the
            ' ComboBox and the TextBoxes.
            Reglage(0).Text = Strings.Left(Buf, Ret)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        For Each Reglage As Object() In Reglages()
            ' Every row is written from its box, including defaults never stored before, so after
            ' OK each key of the table is present in App.ini.
            WritePrivateProfileString(Reglage(1), Reglage(2), Reglage(0).Text, INIfile)
        Next
        ' The main window reads the file again, so a new language holds at once.
        PakUnpak.charger()
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each browse button ButtonN fills the folder box TextBoxN.
    ''' </summary>
    Private Sub Parcourir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click
        ' The box is found by name in the form's own Controls collection, and the dialog opens at
        ' the folder the box already holds.
        Dim Dossier As TextBox = Controls(sender.Name.Replace("Button", "TextBox"))
        FolderBrowserDialog1.SelectedPath = Dossier.Text
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dossier.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

End Class
