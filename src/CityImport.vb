' Windows form that imports a city file into a chosen region slot of a savegame. On load it reads
' the language, savegame folder and Paks folder from App.ini, and it closes itself if the Paks
' folder is unset or if either required patch file is missing there. Button4 fills a ten-row list
' that pairs each region/slot label with a city name read from cities.cxl. Button3 takes the
' region and slot digits from the selected row's label and passes them to VilleImport.UnPak,
' together with the chosen file, the folder and the name typed in TextBox3.
Imports System.Windows
Imports System.Windows.Forms
Imports System.IO
Imports System

Public Class CityImport
    ''' <summary>
    ''' Messages appear only when this holds exactly "French" or "English", so any other INI value
    ''' shows no messages at all.
    ''' </summary>
    Public langue As String

    ''' <summary>
    ''' ANSI Win32 INI reader. The ByVal string is passed as a writable buffer that the API fills,
    ''' and the return value is the number of characters copied, which callers use to cut the padded
    ''' buffer.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" _
Alias "GetPrivateProfileStringA" _
(
ByVal sSectionName As String, _
ByVal sKeyName As String, _
ByVal sDefault As String, _
ByVal sReturnedString As String, _
ByVal lSize As Int32, _
ByVal sFileName As String _
) As Int32


    Dim SaveGameFolder As String
    Dim PaksFolder As String
    ''' <summary>
    ''' The INI file is looked up in the application's own folder, not in the working directory.
    ''' </summary>
    Dim INIfile As String = My.Application.Info.DirectoryPath & "\" & "App.ini"

    Private Sub CityImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Import stays disabled until TextBox3_TextChanged sees all three inputs filled.
        Button3.Enabled = False

        Dim sName As String
        Dim sBuffer As String
        Dim lLen As Int32
        Dim lSize As Int32
        ' One 500-space buffer is reused for every read. Each result is cut with Left to the
        ' returned length, so leftover characters from a longer earlier value are dropped.
        sBuffer = Space(500)
        lSize = 500

        sName = "Language"
        Dim sKEY As String
        Dim sDefault As String

        sKEY = "Default"
        sDefault = "French"
        lLen = GetPrivateProfileString(sName, sKEY, sDefault, sBuffer, lSize, INIfile)
        langue = Strings.Left(sBuffer, lLen)

        '******************************
        sName = "SaveGame"
        sKEY = "Default Folder"
        sDefault = "c:\"

        lLen = GetPrivateProfileString(sName, sKEY, sDefault, sBuffer, lSize, INIfile)
        SaveGameFolder = Strings.Left(sBuffer, lLen)

        TextBox1.Text = SaveGameFolder
        '*******************************

        '*******************************
        sName = "PaksFolder"
        sKEY = "Default Folder"
        ' An empty default means a missing key is handled the same way as an unset folder below.
        sDefault = ""

        lLen = GetPrivateProfileString(sName, sKEY, sDefault, sBuffer, lSize, INIfile)
        PaksFolder = Strings.Left(sBuffer, lLen)

        ' Without a Paks folder the patch checks cannot run, so the form closes and the handler
        ' exits at once.
        If PaksFolder = "" Then
            If langue = "French" Then MsgBox("Vous devez aller dans le menu Options et sélectionner le dossier PAKS.", MsgBoxStyle.OkOnly, "Attention !")
            If langue = "English" Then MsgBox("Please go to Options and set up the PAKS folder.", MsgBoxStyle.OkOnly, "Warning !")
            Me.Close()
            Exit Sub
        End If

        '*******************************
        If File.Exists(PaksFolder & "\YY_mod_carte_vierge.patch") = False Then
            ' Each missing patch file shows its own message and calls Close. The handler keeps
            ' running after Close, so both files are checked.
            If langue = "French" Then MsgBox("Le fichier YY_mod_carte_vierge.patch ne se trouve pas dans votre dossier Paks ! SVP copiez-le à partir du dossier de cette application\mods.", MsgBoxStyle.OkOnly, "Erreur !")
            If langue = "English" Then MsgBox("File YY_mod_carte_vierge.patch not found in your Paks folder ! Please copy this file from this application folder\mods.", MsgBoxStyle.OkOnly, "Erreur !")
            Me.Close()
        End If
        If File.Exists(PaksFolder & "\YY_modregion_base.patch") = False Then
            If langue = "French" Then MsgBox("Le fichier YY_modregion_base.patch ne se trouve pas dans votre dossier Paks ! SVP copiez-le à partir du dossier de cette application\mods.", MsgBoxStyle.OkOnly, "Erreur !")
            If langue = "English" Then MsgBox("File YY_modregion_base.patch not found in your Paks folder ! Please copy this file from this application folder\mods.", MsgBoxStyle.OkOnly, "Erreur !")
            Me.Close()
        End If
        '*******************************

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog starts at the current savegame folder. On cancel, SelectedPath keeps that
        ' start value, so TextBox1 and SaveGameFolder stay the same. The field feeds Button4's
        ' cities.cxl path.
        FolderBrowserDialog1.SelectedPath = SaveGameFolder
        FolderBrowserDialog1.ShowDialog()
        If FolderBrowserDialog1.SelectedPath IsNot Nothing Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
        End If
        SaveGameFolder = TextBox1.Text

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

        ' Only TextBox3 edits re-evaluate this. Filling TextBox1 or TextBox2 after the name leaves
        ' the button as it was.
        If TextBox3.Text = "" Or TextBox1.Text = "" Or TextBox2.Text = "" Then
            Button3.Enabled = False
        Else
            Button3.Enabled = True
        End If
    End Sub

    Private Sub textBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        ' Wipes the system clipboard on every key down in the name box, so a Ctrl+V paste has
        ' nothing to insert past the character filter below.
        System.Windows.Forms.Clipboard.Clear()
    End Sub

    Private Sub textBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' Setting Handled to True discards the typed character. Allowed are codes 65–90 and 97–122
        ' (ASCII letters), backspace (8), any whitespace, and the single codes 45, 224, 231, 232
        ' and 233. For example, '5' (code 53) matches none of these and is dropped.
        If (Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122) Or (Asc(e.KeyChar) >= 65 And Asc(e.KeyChar) <= 90) Or _
            Asc(e.KeyChar) = 8 Or Char.IsWhiteSpace(e.KeyChar) Or Asc(e.KeyChar) = 224 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 231 Or Asc(e.KeyChar) = 232 Or Asc(e.KeyChar) = 233 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' TextBox2 changes only on OK; cancelling keeps the previous file.
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox2.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fichier As String
        Dim repertoire As String
        Dim fic As String = ""
        Dim rep As String = ""

        repertoire = TextBox1.Text
        fichier = TextBox2.Text
        ' All three buttons are locked during the import and unlocked again at the end of both the
        ' empty-input path and the normal path.
        Button3.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False

        If fichier = "" Or repertoire = "" Then
            If langue = "French" Then MsgBox("Dossier de sauvegardes et Fichier à importer ne peuvent êtres vides.", MsgBoxStyle.OkOnly, "Attention !")
            If langue = "English" Then MsgBox("Savegame folder and File to import can't be empty.", MsgBoxStyle.OkOnly, "Warning !")
            Button3.Enabled = False
            Button1.Enabled = True
            Button2.Enabled = True
            Exit Sub
        End If

        ' Live view of ListView1's selected indices, used only to test whether a row is selected.
        ' With no selection nothing is imported and the form is simply reset.
        Dim SelectedItems As New System.Windows.Forms.ListView.SelectedIndexCollection(ListView1)

        If SelectedItems.Count <> 0 Then
            ' The row label comes from Button4 in the fixed form "Region N Slot M", so character 7
            ' is the region digit and character 14 the slot digit. For "Region 3 Slot 7", rep is
            ' "3" and fic is "7".
            rep = ListView1.SelectedItems(0).Text(7)
            fic = ListView1.SelectedItems(0).Text(14)
            Dim import As New VilleImport
            import.UnPak(fichier, repertoire, TextBox3.Text, rep, fic)
            Application.DoEvents()
        End If
        Button3.Enabled = False
        Button1.Enabled = True
        Button2.Enabled = True
        ' Clearing TextBox3 fires its TextChanged handler, which keeps Button3 disabled until a
        ' new name is typed.
        TextBox2.Text = ""
        TextBox3.Text = ""
    
        Me.Refresh()
    End Sub


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim item As String
        Dim cities As Object
            ListView1.Items.Clear()
            ListView1.AllowColumnReorder = True
            ListView1.GridLines = True
            ListView1.FullRowSelect = True
            ' Late-bound COM XML DOM loaded synchronously from cities.cxl. It supplies the city
            ' names, while the StreamReader below reads the same file as plain text for the region
            ' file names.
            Dim citiesxmlfile = CreateObject("Microsoft.XMLDOM")
            citiesxmlfile.async = "false"
            citiesxmlfile.resolveExternals = False
            citiesxmlfile.load(SaveGameFolder & "\" & "cities.cxl")

            Try

                Dim cityname As New ArrayList
                Dim cityfiles As New ArrayList

                'récupération de la liste des regions
                Dim objReader As New System.IO.StreamReader(SaveGameFolder & "\" & "cities.cxl")
                ' The first line is read and discarded before the scan starts.
                Dim sLine As String = objReader.ReadLine

                'récupération du nom de toutes les villes
                Do Until objReader.EndOfStream
                    Dim sLineCities As String = Trim(objReader.ReadLine)
                    ' Each SoloSaveRegion line yields a region file name taken purely by position:
                    ' Left 40 and then Right 23 keep characters 18 to 40 of the trimmed line.
                    If sLineCities.IndexOf("<luatable key='SoloSaveRegion") <> -1 Then
                        Dim sLineRegion As String = LTrim(sLineCities.ToString)
                        sLineRegion = RTrim(sLineRegion)
                        sLineRegion = Strings.Left(sLineCities.ToString, 40)
                        sLineRegion = Strings.Right(sLineRegion, 23)
                        ' A missing file still gets an entry, "XnoneX", so cityfiles stays
                        ' index-aligned with cityname.
                        If File.Exists(SaveGameFolder & "\" & sLineRegion) = False Then
                            sLineRegion = "XnoneX"
                        End If
                        cityfiles.Add(sLineRegion)
                    End If

                Loop
                objReader.Close()

          
                ' Names are collected in document order. cityfiles and cityname are paired only by
                ' position, so the nth region line goes with the nth CityName value.
                For Each cities In citiesxmlfile.getElementsByTagName("luaitem[@key='CityName']")
                    cityname.Add(cities.getAttribute("value"))
                Next
                Dim region As New ArrayList
                Dim tabsubregion As New ArrayList

                ' Ten placeholders, one per label in region. "-" remains for any slot with no
                ' matched city.
                For s As Integer = 0 To 9 Step 1
                    tabsubregion.Add("-")
                Next

                region.Add("Region 1 Slot 6")
                region.Add("Region 1 Slot 7")
                region.Add("Region 2 Slot 6")
                region.Add("Region 2 Slot 7")
                region.Add("Region 3 Slot 6")
                region.Add("Region 3 Slot 7")
                region.Add("Region 4 Slot 6")
                region.Add("Region 4 Slot 7")
                region.Add("Region 5 Slot 6")
                region.Add("Region 5 Slot 7")


                Dim cpt As Integer = 0
                For Each item In cityfiles
                    If item <> "XnoneX" Then
                        ' Character 14 of the file name selects the region (1–5) and character 18
                        ' the slot (6 or 7), which maps to index (region−1)×2 + (slot−6). For
                        ' example, region "4" and slot "6" give index 6, "Region 4 Slot 6". Other
                        ' digits leave every slot unchanged, and a later file for the same slot
                        ' overwrites an earlier name.
                        If CStr(item.Chars(14)) = "1" And CStr(item.Chars(18)) = "6" Then
                            tabsubregion.Item(0) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "1" And CStr(item.Chars(18)) = "7" Then
                            tabsubregion.Item(1) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "2" And CStr(item.Chars(18)) = "6" Then
                            tabsubregion.Item(2) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "2" And CStr(item.Chars(18)) = "7" Then
                            tabsubregion.Item(3) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "3" And CStr(item.Chars(18)) = "6" Then
                            tabsubregion.Item(4) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "3" And CStr(item.Chars(18)) = "7" Then
                            tabsubregion.Item(5) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "4" And CStr(item.Chars(18)) = "6" Then
                            tabsubregion.Item(6) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "4" And CStr(item.Chars(18)) = "7" Then
                            tabsubregion.Item(7) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "5" And CStr(item.Chars(18)) = "6" Then
                            tabsubregion.Item(8) = cityname(cpt) : End If
                        If CStr(item.Chars(14)) = "5" And CStr(item.Chars(18)) = "7" Then
                            tabsubregion.Item(9) = cityname(cpt) : End If
                    End If
                    ' Advances for every entry, XnoneX included, to keep the pairing with
                    ' cityname.
                    cpt += 1
            Next

            ' Each row's text is the fixed label that Button3 later parses by character position,
            ' with the city name or "-" as its subitem.
            For s As Integer = 0 To region.Count - 1 Step 1
                    Dim NewItem As New ListViewItem()
                    NewItem.Text = CStr(region.Item(s))
                    ListView1.Items.Add(NewItem)
                    NewItem.SubItems.Add(tabsubregion.Item(s))
            Next

            Catch ex As UnauthorizedAccessException
            Catch ex As IOException
        End Try

    End Sub

End Class
