''' <summary>
''' A dialog that collects a replacement name of exactly FormSgbinRepak.NewNameMaxLength characters,
''' limited to lowercase letters and digits. While the user types, the OK button shows how many
''' characters remain, and it is enabled only when the length is exact. On OK, the text is written
''' to FormSgbinRepak.NewNameByUser. Any close that does not come from OK is refused.
''' </summary>
Public Class InputBoxSgbinRepak
    Private TextValue As Integer = FormSgbinRepak.NewNameMaxLength
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        ' The result goes back through a shared field rather than a return value, and this Close
        ' succeeds because DialogResult is already OK.
        FormSgbinRepak.NewNameByUser = TextBox1.Text
        Me.Close()
    End Sub
    Private Sub InputBoxSgbinRepak_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim LabelText As String = ""
        If PakUnpak.langue = "French" Then LabelText = "Longueur requise : " & FormSgbinRepak.NewNameMaxLength & " caractères. (Lettres et chiffres uniquement)"
        If PakUnpak.langue = "English" Then LabelText = "Required length : " & FormSgbinRepak.NewNameMaxLength & " characters. (Letters and numbers only)"
        Label1.Text = LabelText
        TextBox1.MaxLength = FormSgbinRepak.NewNameMaxLength

        OK_Button.Enabled = False
        ' The button starts disabled and shows the full required count, for example 8.
        OK_Button.Text = FormSgbinRepak.NewNameMaxLength
    End Sub
    Private Sub InputBoxSgbinRepak_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
        Else
            ' This blocks every close path, including the window's close box, until OK has set
            ' DialogResult.
            e.Cancel = True
        End If
    End Sub
    Private Sub textBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' The clipboard is emptied on each key down in the box.
        Clipboard.Clear()
    End Sub
    Private Sub textBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' And binds tighter than Or, so codes 97-122 (a to z), 8 (Backspace) and 48-57 (0 to 9)
        ' get through, and every other key is discarded.
        If Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Or Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' With a maximum of 8 and 5 characters typed, the button shows 3, then switches to "OK"
        ' and is enabled when the count reaches 0.
        TextValue = FormSgbinRepak.NewNameMaxLength - TextBox1.TextLength
        OK_Button.Text = TextValue
        If TextBox1.TextLength = FormSgbinRepak.NewNameMaxLength Then
            OK_Button.Enabled = True
            OK_Button.Text = "OK"
        End If
        If Not TextBox1.TextLength = FormSgbinRepak.NewNameMaxLength Then OK_Button.Enabled = False
        Me.Refresh()
    End Sub
End Class
