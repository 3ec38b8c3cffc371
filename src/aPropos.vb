''' <summary>
''' Fills the about box on load: the application title, or the assembly name without its extension
''' when the title is empty, and "Version " followed by the full version number.
''' </summary>
Public Class aPropos

    Private Sub aPropos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim NomAssembly As String

        'Récupération des informations du programme
        If My.Application.Info.Title <> "" Then
            NomAssembly = My.Application.Info.Title
        Else
            NomAssembly = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        LabelTitre.Text = NomAssembly
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

End Class
