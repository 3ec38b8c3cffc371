Imports System.Runtime.InteropServices

''' <summary>
''' Unpacks every .pak archive and then every .patch archive found anywhere under the source folder
''' into the target folder. Two recursive scans collect the paths first, then one Unpak instance
''' receives them one at a time, with all .pak files handled before any .patch file. Status text and
''' the progress bar on UnpakFullGame are updated for each file, and text is set only when
''' PakUnpak.langue is exactly "French" or "English". Application.DoEvents after each step lets the
''' window repaint during the long synchronous run.
''' </summary>
Public Class UnpakALL

    ''' <summary>
    ''' Binds zlib's uncompress: destLen goes in as the capacity of dest and comes back as the
    ''' number of bytes written, and the result is zlib's status code, 0 on success.
    ''' </summary>
    <DllImport("zlib1.DLL", EntryPoint:="uncompress")> _
    Friend Shared Function UncompressByteArray(ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    End Function

    Public Function UnPakGame(ByVal source As String, ByVal target As String) As Byte

        Dim listpak As New ArrayList
        Dim listpakname As New ArrayList
        Dim listpatch As New ArrayList
        Dim listpatchname As New ArrayList
        ' Sub-directories included
        For Each path As String In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchAllSubDirectories, "*.pak")
            ' Declared as Object, so FullName and Name are resolved by late binding at run time.
            Dim infostats As Object = My.Computer.FileSystem.GetFileInfo(path)
            listpak.Add(infostats.fullname)
            listpakname.Add(infostats.name)
            If PakUnpak.langue = "French" Then
                UnpakFullGame.StatusForm2.Text = "Collecte fichiers Paks (1/2) - Patientez s.v.p."
            End If
            If PakUnpak.langue = "English" Then
                UnpakFullGame.StatusForm2.Text = "Collecting Paks files (1/2) - Please wait."
            End If
            Application.DoEvents()
        Next

        ' Sub-directories included
        For Each path As String In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchAllSubDirectories, "*.patch")
            Dim infostats As Object = My.Computer.FileSystem.GetFileInfo(path)
            listpatch.Add(infostats.fullname)
            listpatchname.Add(infostats.name)
            If PakUnpak.langue = "French" Then
                UnpakFullGame.StatusForm2.Text = "Collecte fichiers Patch (2/2) - Patientez s.v.p."
            End If
            If PakUnpak.langue = "English" Then
                UnpakFullGame.StatusForm2.Text = "Collecting Patch files (2/2) - Please wait."
            End If
            Application.DoEvents()
        Next

        Dim unpack As New Unpak
        Dim percent As Integer = 0
        For I As Integer = 0 To listpak.Count - 1
            If PakUnpak.langue = "French" Then
                UnpakFullGame.StatusForm2.Text = "(1/2) Décompression des .Pak (" + CStr(I + 1) + " / " + CStr(listpak.Count) + ") - " & listpakname.Item(I)
            End If
            If PakUnpak.langue = "English" Then
                UnpakFullGame.StatusForm2.Text = "(1/2) Uncompressing .Pak (" + CStr(I + 1) + " / " + CStr(listpak.Count) + ") - " & listpakname.Item(I)
            End If
            unpack.UnPak((listpak.Item(I)), target)
            ' The / operator divides as Double before the Integer assignment rounds it, so with 3
            ' files I=1 gives 33.33 → 33 and I=2 gives 66.67 → 67. The bar is set after each
            ' unpack from the zero-based index, so it never reaches 100 here. An empty list never
            ' enters the loop, so no division by zero occurs.
            percent = (I / listpak.Count) * 100
            UnpakFullGame.ProgressBar1.Value = percent
            Application.DoEvents()
        Next
        ' The .patch phase starts its percentage again from zero. The bar keeps its last .pak
        ' value until the first .patch file has been unpacked.
        percent = 0
        For I As Integer = 0 To listpatch.Count - 1
            If PakUnpak.langue = "French" Then
                UnpakFullGame.StatusForm2.Text = "(2/2) Décompression des .Patch (" + CStr(I + 1) + " / " + CStr(listpatch.Count) + ") - " & listpatchname.Item(I)
            End If
            If PakUnpak.langue = "English" Then
                UnpakFullGame.StatusForm2.Text = "(2/2) Uncompressing .Patch (" + CStr(I + 1) + " / " + CStr(listpatch.Count) + ") - " & listpatchname.Item(I)
            End If
            unpack.UnPak((listpatch.Item(I)), target)
            percent = (I / listpatch.Count) * 100
            UnpakFullGame.ProgressBar1.Value = percent
            Application.DoEvents()
        Next

        ' With any other value of langue, no completion message is shown.
        If PakUnpak.langue = "French" Then
            MsgBox("Les fichiers sont décompressés", MsgBoxStyle.OkOnly, "Job Terminé")
        End If
        If PakUnpak.langue = "English" Then
            MsgBox("All files are uncompressed", MsgBoxStyle.OkOnly, "Job done")
        End If

    End Function

End Class
