''' <summary>
''' Lets the user pick a save-game folder, lists the cities recorded in its cities.cxl file and
''' exports the selected city's save through ExportCity.Pak. The load handler reads the language,
''' folders and the patch Version and Built numbers from App.ini into fields, and the button
''' handlers share them. Button2 must fill the list before Button3 can export, because Button3 reads
''' the file name from the selected row's second column. ModsExport follows CheckBox1 and is passed
''' to the export.
''' </summary>
Public Class Cityexport
    Public langue As String
    Public ModsExport As Boolean
    Public PaksFolder As String
    Private Version, Built As Integer
    Private SaveGameFolder As String

    ''' <summary>
    ''' App.ini is looked up in the folder holding the executable.
    ''' </summary>
    Private INIfile As String = My.Application.Info.DirectoryPath & "\App.ini"

    ''' <summary>
    ''' Returns the number of characters copied into the buffer. The buffer can receive at most
    ''' lSize minus one characters.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" _
(ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, ByVal sReturnedString As String, _
 ByVal lSize As Integer, ByVal sFileName As String) As Integer

    Private Sub CityExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sTemp As String
        Dim lRetVal As Integer
        Dim lLen As Integer
        Dim sKeyName As String
        Dim sSectionName As String
        Dim sDefault As String


        ' One 500-character buffer is reused for every read. Taking Left by the returned length
        ' strips the leftover padding and any earlier value.
        sTemp = Space$(500)
        lLen = 500
        '====================================================
        sSectionName = "Language"
        sKeyName = "Default"
        sDefault = "French"
        lRetVal = GetPrivateProfileString(sSectionName, sKeyName, sDefault, sTemp, lLen, INIfile)
        langue = Microsoft.VisualBasic.Left(sTemp, lRetVal)
        '====================================================
        sSectionName = "SaveGame"
        sKeyName = "Default Folder"
        sDefault = "c:\"
        lRetVal = GetPrivateProfileString(sSectionName, sKeyName, sDefault, sTemp, lLen, INIfile)
        SaveGameFolder = Microsoft.VisualBasic.Left(sTemp, lRetVal)
        TextBox1.Text = SaveGameFolder
        '====================================================
        sSectionName = "PATCH"
        sKeyName = "Version"
        sDefault = "3"
        lRetVal = GetPrivateProfileString(sSectionName, sKeyName, sDefault, sTemp, lLen, INIfile)
        ' The string is converted implicitly to Integer, so the default "3" gives 3.
        Version = Microsoft.VisualBasic.Left(sTemp, lRetVal)
        '====================================================
        sSectionName = "PATCH"
        sKeyName = "Built"
        sDefault = "383"
        lRetVal = GetPrivateProfileString(sSectionName, sKeyName, sDefault, sTemp, lLen, INIfile)
        Built = Microsoft.VisualBasic.Left(sTemp, lRetVal)
        '====================================================
        sSectionName = "PaksFolder"
        sKeyName = "Default Folder"
        sDefault = ""
        lRetVal = GetPrivateProfileString(sSectionName, sKeyName, sDefault, sTemp, lLen, INIfile)
        PaksFolder = Microsoft.VisualBasic.Left(sTemp, lRetVal)
        '====================================================
        If PaksFolder = "" Then
            If langue = "French" Then
                MsgBox("Vous devez aller dans le menu Options et sélectionner le dossier PAKS.", MsgBoxStyle.OkOnly, "Attention !")
            End If
            If langue = "English" Then
                MsgBox("Please go to Options and set up the PAKS folder.", MsgBoxStyle.OkOnly, "Warning !")
            End If
            Me.Close()
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FolderBrowserDialog1.SelectedPath = SaveGameFolder
        FolderBrowserDialog1.ShowDialog()
        If FolderBrowserDialog1.SelectedPath IsNot Nothing Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath

        End If
        ' On cancel, SelectedPath keeps the preset folder, so SaveGameFolder stays unchanged.
        SaveGameFolder = TextBox1.Text
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' On efface la liste
        ListView1.Items.Clear()

        ' definit la liste comme reordonnable par cliquer-deposer
        ListView1.AllowColumnReorder = True

        ' Montre les lignes de la grille
        ListView1.GridLines = True

        ' Affiche les items en détail complets
        ListView1.FullRowSelect = True

        Dim item As Object
        Dim oXMLDoc As Object
        Dim indexCity As Integer
        Dim oListItem As System.Windows.Forms.ListViewItem
        Dim City As String
        Dim filecity As String
        Dim fichier As System.IO.StreamReader
        Dim line As String

        ' Loading is synchronous, so the document is complete before it is queried in the loop
        ' over city names.
        oXMLDoc = CreateObject("Microsoft.XMLDOM") 'On est OBLIGE de faire comme ça !
        oXMLDoc.async = "false"
        oXMLDoc.resolveExternals = False
        oXMLDoc.load(SaveGameFolder & "\cities.cxl")


        ' Access and I/O errors are swallowed, which leaves the list with whatever rows were added
        ' before the error.
        Try
            Dim ArrayofCities As New ArrayList
            Dim ArrayOfCitiesFiles As New ArrayList
            fichier = New System.IO.StreamReader(SaveGameFolder & "\cities.cxl")
            ' The first line is read and discarded, so it is never tested for a region entry.
            line = fichier.ReadLine()
            While Not fichier.EndOfStream
                City = Trim(fichier.ReadLine)

                If City.IndexOf("<luatable key='SoloSaveRegion") <> -1 Then
                    filecity = LTrim(City.ToString)
                    filecity = RTrim(filecity)
                    ' Left 40 then Right 23 keeps characters 18 to 40 of the trimmed line as the
                    ' save file name.
                    filecity = Microsoft.VisualBasic.Left(City.ToString, 40)
                    filecity = Microsoft.VisualBasic.Right(filecity, 23)
                    ' A missing file is replaced by an error text. Button3's existence check then
                    ' fails for that row, so it cannot be exported.
                    If IO.File.Exists(SaveGameFolder & "\" & filecity) = False Then
                        If langue = "French" Then
                            filecity = "ERREUR! Fichier absent!"
                        End If
                        If langue = "English" Then
                            filecity = "ERROR! File not found!!"
                        End If
                    End If
                    ArrayOfCitiesFiles.Add(filecity)
                End If
            End While
            fichier.Close()
            ' Gathers the value attribute of each element matched by the CityName pattern, in
            ' document order.
            For Each item In oXMLDoc.getElementsByTagName("luaitem[@key='CityName']")
                ArrayofCities.Add(item.getAttribute("value"))
            Next
            ' Row i pairs city name i with file i. This relies on both lists having the same
            ' order, and on the file list having at least as many entries.
            For indexCity = 0 To ArrayofCities.Count - 1
                oListItem = New System.Windows.Forms.ListViewItem
                oListItem.Text = (ArrayofCities.Item(indexCity))
                ListView1.Items.Add(oListItem)
                oListItem.SubItems.Add(ArrayOfCitiesFiles.Item(indexCity))
            Next
        Catch ex As UnauthorizedAccessException
        Catch ex As IO.IOException
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Saveandmod, citiesxlsav As String
        Dim indexCity As Integer


        ' The flag is re-read here, so the export uses the checkbox state at the moment of the
        ' click.
        If CheckBox1.Checked = True Then
            ModsExport = True
        Else
            ModsExport = False
        End If
        Dim SelectedItems As New System.Windows.Forms.ListView.SelectedIndexCollection(ListView1)
        If SelectedItems.Count = 0 Then
            ' Ne fait rien
        Else
            ' Only the first selected row is exported.
            indexCity = ListView1.SelectedItems.Item(0).Index
            ' The file is checked again at export time, in case it disappeared after the list was
            ' filled.
            If IO.File.Exists(SaveGameFolder & "\" & ListView1.Items(indexCity).SubItems(1).Text) = True Then
                If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim cExport As New ExportCity
                    Saveandmod = SaveFileDialog1.FileName
                    citiesxlsav = SaveGameFolder & "\" & ListView1.Items(indexCity).SubItems(1).Text
                    ' Passes the source save, the chosen destination, the patch numbers read from
                    ' App.ini and the mods flag.
                    cExport.Pak(citiesxlsav, Saveandmod, Version, Built, ModsExport)

                    ' Lets the form process pending messages after the export returns.
                    Application.DoEvents()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps ModsExport in step with the checkbox between exports.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            ModsExport = True
        Else
            ModsExport = False
        End If
    End Sub
End Class
