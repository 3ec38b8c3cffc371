' Rebuilds an unpacked folder under a name the user picks, then packs every file in it into one
' .sgbin file. SGBINPak reads the original name from FileName.dat and rewrites that name inside
' the _l1–_l4, graph.bin and .sg files. It wraps each .dds file in fixed leading and trailing
' bytes and moves files that carry the old name. Each file is then zlib-compressed through
' CompressBytes into a data block starting at offset 48, and a table built in a temporary FT.dat
' is encrypted with RC4EnDeCrypt and appended. The SHA-1 of everything after offset 48 goes into
' the header, which is written last.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Public Class SgbinRepak

    ''' <summary>
    ''' ANSI INI reader. The String buffer passed ByVal is filled in place, and the return value is
    ''' the number of characters copied, which callers pass to Left to cut off the remaining
    ''' padding.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" _
    (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sDefault As String, _
ByVal sReturnedString As String, ByVal lSize As Integer, ByVal sFileName As String) As Integer


#Region "imports"
    ''' <summary>
    ''' zlib's compress. destLen goes in as the capacity of dest and comes back as the compressed
    ''' size, and a return of 0 means success.
    ''' </summary>
    <DllImport("zlib1.DLL", EntryPoint:="compress")> _
    Friend Shared Function CompressByteArray(ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    End Function
#End Region

#Region "rc4"
    'rc4 fonctions
    Shared Function RC4EnDeCrypt(ByVal plaintxt As Byte(), ByVal password As Byte()) As Byte()
        Dim i As Integer
        Dim cipher(plaintxt.Length) As Byte
        Dim x, j, result As Integer

        Dim s(0 To 256) As Integer
        x = 0
        j = 0
        ' Runs the RC4 key schedule, then the loop below XORs each byte with the next keystream
        ' byte. The array passed in is overwritten and also returned, so encrypting and decrypting
        ' are the same call and the caller's own array changes.
        RC4Initialize(password, s)
        For i = 0 To plaintxt.Length - 1
            x = (x + 1) Mod 256
            j = (j + s(x)) Mod 256
            Dim t As Integer
            t = s(x)
            s(x) = s(j)
            s(j) = t
            result = s((s(x) + s(j)) Mod 256)
            ' result is always an s-box entry between 0 and 255, so Convert.ToByte cannot overflow
            ' here.
            plaintxt(i) = plaintxt(i) Xor Convert.ToByte(result)
        Next
        Return plaintxt
    End Function

    ''' <summary>
    ''' Fills sbox with 0 to 255, then swaps entries driven by the key bytes, reusing the key
    ''' cyclically through i Mod keyLen. An empty key makes keyLen zero, and the integer Mod then
    ''' throws DivideByZeroException.
    ''' </summary>
    Protected Shared Sub RC4Initialize(ByVal key As Byte(), ByRef sbox As Int32())
        Dim i, j As Integer
        Dim keyLen As Integer = key.Length
        For i = 0 To 255
            sbox(i) = i
        Next
        j = 0
        For i = 0 To 255
            j = (j + sbox(i) + key(i Mod keyLen)) Mod 256
            Dim t As Integer = sbox(i)
            sbox(i) = sbox(j)
            sbox(j) = t
        Next
    End Sub
#End Region

#Region "zlib"
    ''' <summary>
    ''' Compresses Data with zlib into a buffer sized for the worst case. With no TempBuffer, the
    ''' compressed bytes replace Data; with one, they stay in TempBuffer trimmed to size and Data is
    ''' untouched. Returns the compressed length, or -1 when zlib reports an error, in which case
    ''' Data keeps its original bytes.
    ''' </summary>
    Function CompressBytes(ByRef Data() As Byte, Optional ByRef TempBuffer() As Byte = Nothing) As Integer
        Dim bufferSize As Long
        Dim bufferSizeI As Integer
        Dim resu As Integer
        Dim reuse As Boolean

        bufferSize = UBound(Data) + 1
        reuse = TempBuffer IsNot Nothing
        ' Capacity is n plus 1% plus 12, with the Double result rounded on assignment: a 1000-byte
        ' input gives 1000 + 10 + 12 = 1022. ReDim allocates one element more than that, but only
        ' bufferSizeI is passed to zlib as the capacity.
        bufferSizeI = UBound(Data) + 1 : bufferSizeI = bufferSizeI + bufferSizeI * 0.01 + 12 : ReDim TempBuffer(bufferSizeI)

        ' After a successful call, bufferSizeI no longer holds the capacity; it holds the actual
        ' compressed size, which the trimming below relies on.
        resu = CompressByteArray(TempBuffer, bufferSizeI, Data, UBound(Data) + 1)
        If resu = 0 Then
            If reuse Then
                ReDim Preserve TempBuffer(bufferSizeI - 1)
            Else
                ' Data is resized to exactly the compressed length, and the spare capacity of
                ' TempBuffer is dropped.
                ReDim Data(bufferSizeI - 1)
                Array.Copy(TempBuffer, Data, bufferSizeI)
                TempBuffer = Nothing
            End If

            Return bufferSizeI
        Else
            Return -1
        End If
    End Function
#End Region

#Region "encoding"
    ''' <summary>
    ''' ISO-8859-1 maps each byte to one character and back, so binary files round-trip. It must
    ''' match ByteArrayToString.
    ''' </summary>
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As Encoding = encoding.GetEncoding("ISO-8859-1")
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Each byte becomes the character with the same code, so any byte sequence survives string
    ''' replacement and StrToByteArray unchanged, apart from the replaced names.
    ''' </summary>
    Function ByteArrayToString(ByVal bytArray As Byte()) As String
        Dim encoding As Encoding = encoding.GetEncoding("ISO-8859-1")
        Dim result As String = encoding.GetString(bytArray)
        Return result
    End Function

#End Region

#Region "Function_Sgbin_PAK"
    ''' <summary>
    ''' Rewrites source in place: files are overwritten, moved and deleted. It then writes
    ''' target\&lt;new name&gt;.sgbin, with version and built copied straight into the header. When
    ''' FileName.dat is missing it only shows a message.
    ''' </summary>
    Function SGBINPak(ByVal source As String, ByVal target As String, ByVal version As Integer, ByVal built As Integer) As Byte

        Dim BinaryStreamFT, BinaryStream As FileStream
        Dim BinaryStreamRepak As BinaryWriter
        Dim BinaryStreamFTwrite As BinaryWriter
        Dim LastSeparator As Integer
        Dim FTDatSize As Integer

#Region "Declaration"
        Dim index As Integer
        Dim IndexFile As Integer

        Dim FullName As New ArrayList
        Dim NameTabs As String()
        Dim Filetab As Integer
        Dim NameTabs_Length As Integer()
        Dim ddsFileTab As New ArrayList
        Dim compressedlength As Integer()
        Dim originallength As New ArrayList
        Dim originalposition As Integer()

        Dim fichier As FileStream
        Dim SHAProvider As SHA1CryptoServiceProvider
        Dim SHAHash As Byte()
        Dim PositionData As Integer
        Dim SourceStream As FileStream
        Dim SHAProvider2 As SHA1CryptoServiceProvider
        Dim SHAHash2 As Byte()
        Dim msjdds As String
        Dim changename As String
        Dim NewNameByUser As String
        Dim FileNumber As Integer
        Dim Fileindex As Integer
        Dim ddsFileArray() As Byte
        Dim ddsFileArrayCc() As Byte

        Dim Fileinfo As Object
        Dim ddsrenomme_l1 As String
        Dim DDS_l1() As Byte
        Dim file_l1 As FileStream
        Dim file_l1Write As BinaryWriter
        Dim Array_l1() As Byte
        Dim changename_l1 As String
        Dim i_l1 As Integer

        Dim ddsrenomme_l2 As String
        Dim DDS_l2() As Byte
        Dim file_l2 As FileStream
        Dim file_l2Write As BinaryWriter
        Dim Array_l2() As Byte
        Dim changename_l2 As String
        Dim i_l2 As Integer

        Dim ddsrenomme_l3 As String
        Dim DDS_l3() As Byte
        Dim file_l3 As FileStream
        Dim file_l3Write As BinaryWriter
        Dim Array_l3() As Byte
        Dim changename_l3 As String
        Dim i_l3 As Integer

        Dim ddsrenomme_l4 As String
        Dim DDS_l4() As Byte
        Dim file_l4 As FileStream
        Dim file_l4Write As BinaryWriter
        Dim Array_l4() As Byte
        Dim changename_l4 As String
        Dim i_l4 As Integer

        Dim ddsrenomme_graph As String
        Dim DDS_graph() As Byte
        Dim file_graph As FileStream
        Dim file_graphWrite As BinaryWriter
        Dim Array_graph() As Byte
        Dim changename_graph As String
        Dim i_graph As Integer

        Dim ddsrenomme_sg As String
        Dim DDS_sg() As Byte
        Dim file_sg As FileStream
        Dim file_sgWrite As BinaryWriter
        Dim Array_sg() As Byte
        Dim changename_sg As String
        Dim i_sg As Integer

        Dim ddsMyCiDir As String
        Dim ddsMyCi As FileStream
        Dim ddsMyCiBinaryWriter As BinaryWriter
        Dim ddsMyCifilename As String
        Dim ddsMyCipath As String

        Dim ddsrenomme As Object
        Dim renomme As String

        ' Fixed 500-character buffer that the INI API fills; its length is passed alongside so the
        ' API stays inside it.
        Dim SortieFileNameDat As String = Space(500)
        Dim TailleSortieFileNameDat As Integer = 500

        Dim NomOriginalFileNamedat As String
        Dim NomOriginalFileNamedat_minmaj As String
        Dim FileNameDatLocation As String = source & "\FileName.dat"

        ' This read happens before the existence check below; when the file is absent, the result
        ' is not used.
        Dim SortieFileNameDatfichier As Integer = GetPrivateProfileString("SGBINinfo", "OriginalName", "0", SortieFileNameDat, TailleSortieFileNameDat, FileNameDatLocation)

#End Region
        'on vérifie si fichier filename.dat est présent.
        If File.Exists(FileNameDatLocation) = False Then
            If PakUnpak.langue = "French" Then
                MsgBox("Fichier FileName.dat absent!", MsgBoxStyle.Exclamation, "Opération annulée.")
            End If
            If PakUnpak.langue = "English" Then
                MsgBox("FileName.dat not found!", MsgBoxStyle.Exclamation, "Operation aborded.")
            End If

        Else

            'on lit le fichier filename.dat pour récupérer le nom original du fichier sgbin à repaker (celui dans la racine de "source.")
            NomOriginalFileNamedat = Left(SortieFileNameDat, SortieFileNameDatfichier - 3) 'retire les 3 derniers caracteres (.sg)
            ' The buffer still holds the first value, so only the new count passed to Left keeps
            ' stray characters of that earlier read out of the mixed-case name.
            SortieFileNameDatfichier = GetPrivateProfileString("SGBINinfo", "OriginalNameMinMaj", "0", SortieFileNameDat, TailleSortieFileNameDat, FileNameDatLocation)
            NomOriginalFileNamedat_minmaj = Left(SortieFileNameDat, SortieFileNameDatfichier)

            ' on efface le fichier
            Kill(source & "\FileName.dat")


            'on inaugure le fichier nom du fichier sgbin. 
            FormSgbinRepak.NewNameMaxLength = Len(NomOriginalFileNamedat)
            ' FileName.dat is already deleted at this point, so the later *.* scan does not pack
            ' it. NewNameMaxLength is set before the dialog opens, and the chosen name is read
            ' back from FormSgbinRepak afterwards.
            InputBoxSgbinRepak.ShowDialog()
            NewNameByUser = FormSgbinRepak.NewNameByUser

            'renommage des fichiers dds
            msjdds = ""

            ' GetFiles returns a finished list, so files written inside the loop are not visited
            ' again. Whichever *_l1 file matched, the output is named after the new name, so
            ' several matches would each overwrite the same file.
            For Each ddsrenomme_l1 In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "*_l1")

                DDS_l1 = My.Computer.FileSystem.ReadAllBytes(ddsrenomme_l1)
                msjdds = ByteArrayToString(DDS_l1)

                ' First pass: replaces the OriginalName form of the name everywhere in the file's
                ' bytes.
                msjdds = msjdds.Replace(NomOriginalFileNamedat, NewNameByUser)


                'replace \maj\ by \MAJ\
                changename_l1 = NewNameByUser
                ' Copies the capitals of the mixed-case original onto the new name position by
                ' position: original aBc with new name xyz gives xYz. The new name needs a
                ' character at each uppercase position of the original.
                For i_l1 = 0 To Len(NomOriginalFileNamedat_minmaj) - 1
                    If Char.IsUpper(NomOriginalFileNamedat_minmaj, i_l1) = True Then
                        Mid(changename_l1, i_l1 + 1) = System.Char.ToUpper(CChar(Mid(changename_l1, i_l1 + 1)))
                    End If
                Next

                ' Second pass: replaces the mixed-case form with the new name carrying the same
                ' capitals.
                msjdds = msjdds.Replace(NomOriginalFileNamedat_minmaj, changename_l1)


                Array_l1 = StrToByteArray(msjdds)

                ' FileMode.Create truncates an existing file, so rewriting under the same name
                ' leaves no old trailing bytes.
                file_l1 = New FileStream(source & "\" & NewNameByUser & "_l1", FileMode.Create, FileAccess.Write)
                file_l1Write = New BinaryWriter(file_l1)
                With file_l1Write
                    .Write(Array_l1)

                End With
                file_l1.Close()
                file_l1.Dispose()

                ' Under the same name the file just written is the original, so it stays.
                If NewNameByUser <> NomOriginalFileNamedat Then Kill(source & "\" & NomOriginalFileNamedat & "_l1")
            Next
            ' Same two-pass replacement as the _l1 loop, here for *_l2 files; the _l3 and _l4
            ' loops below repeat it as well.
            For Each ddsrenomme_l2 In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "*_l2")

                DDS_l2 = My.Computer.FileSystem.ReadAllBytes(ddsrenomme_l2)
                msjdds = ByteArrayToString(DDS_l2)
                msjdds = msjdds.Replace(NomOriginalFileNamedat, NewNameByUser)


                'replace \maj\ by \MAJ\
                changename_l2 = NewNameByUser
                For i_l2 = 0 To Len(NomOriginalFileNamedat_minmaj) - 1
                    If Char.IsUpper(NomOriginalFileNamedat_minmaj, i_l2) = True Then
                        Mid(changename_l2, i_l2 + 1) = System.Char.ToUpper(CChar(Mid(changename_l2, i_l2 + 1)))
                    End If
                Next

                msjdds = msjdds.Replace(NomOriginalFileNamedat_minmaj, changename_l2)


                Array_l2 = StrToByteArray(msjdds)

                file_l2 = New FileStream(source & "\" & NewNameByUser & "_l2", FileMode.Create, FileAccess.Write)
                file_l2Write = New BinaryWriter(file_l2)
                With file_l2Write
                    .Write(Array_l2)

                End With
                file_l2.Close()
                file_l2.Dispose()

                If NewNameByUser <> NomOriginalFileNamedat Then Kill(source & "\" & NomOriginalFileNamedat & "_l2")
            Next

            For Each ddsrenomme_l3 In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "*_l3")

                DDS_l3 = My.Computer.FileSystem.ReadAllBytes(ddsrenomme_l3)
                msjdds = ByteArrayToString(DDS_l3)
                msjdds = msjdds.Replace(NomOriginalFileNamedat, NewNameByUser)

                'replace \maj\ by \MAJ\
                changename_l3 = NewNameByUser
                For i_l3 = 0 To Len(NomOriginalFileNamedat_minmaj) - 1
                    If Char.IsUpper(NomOriginalFileNamedat_minmaj, i_l3) = True Then
                        Mid(changename_l3, i_l3 + 1) = System.Char.ToUpper(CChar(Mid(changename_l3, i_l3 + 1)))
                    End If
                Next

                msjdds = msjdds.Replace(NomOriginalFileNamedat_minmaj, changename_l3)


                Array_l3 = StrToByteArray(msjdds)

                file_l3 = New FileStream(source & "\" & NewNameByUser & "_l3", FileMode.Create, FileAccess.Write)
                file_l3Write = New BinaryWriter(file_l3)
                With file_l3Write
                    .Write(Array_l3)

                End With
                file_l3.Close()
                file_l3.Dispose()
                If NewNameByUser <> NomOriginalFileNamedat Then Kill(source & "\" & NomOriginalFileNamedat & "_l3")
            Next

            For Each ddsrenomme_l4 In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "*_l4")
                DDS_l4 = My.Computer.FileSystem.ReadAllBytes(ddsrenomme_l4)
                msjdds = ByteArrayToString(DDS_l4)
                msjdds = msjdds.Replace(NomOriginalFileNamedat, NewNameByUser)

                'replace \maj\ by \MAJ\
                changename_l4 = NewNameByUser
                For i_l4 = 0 To Len(NomOriginalFileNamedat_minmaj) - 1
                    If Char.IsUpper(NomOriginalFileNamedat_minmaj, i_l4) = True Then
                        Mid(changename_l4, i_l4 + 1) = System.Char.ToUpper(CChar(Mid(changename_l4, i_l4 + 1)))
                    End If
                Next

                msjdds = msjdds.Replace(NomOriginalFileNamedat_minmaj, changename_l4)


                Array_l4 = StrToByteArray(msjdds)

                file_l4 = New FileStream(source & "\" & NewNameByUser & "_l4", FileMode.Create, FileAccess.Write)
                file_l4Write = New BinaryWriter(file_l4)
                With file_l4Write
                    .Write(Array_l4)

                End With
                file_l4.Close()
                file_l4.Dispose()

                If NewNameByUser <> NomOriginalFileNamedat Then Kill(source & "\" & NomOriginalFileNamedat & "_l4")
            Next
            ' graph.bin keeps its own name. Only its contents change, so it is deleted and
            ' recreated under the same path.
            For Each ddsrenomme_graph In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "graph.bin")
                DDS_graph = My.Computer.FileSystem.ReadAllBytes(ddsrenomme_graph)
                msjdds = ByteArrayToString(DDS_graph)
                msjdds = msjdds.Replace(NomOriginalFileNamedat, NewNameByUser)

                'replace \maj\ by \MAJ\
                changename_graph = NewNameByUser
                For i_graph = 0 To Len(NomOriginalFileNamedat_minmaj) - 1
                    If Char.IsUpper(NomOriginalFileNamedat_minmaj, i_graph) = True Then
                        Mid(changename_graph, i_graph + 1) = System.Char.ToUpper(CChar(Mid(changename_graph, i_graph + 1)))
                    End If
                Next

                msjdds = msjdds.Replace(NomOriginalFileNamedat_minmaj, changename_graph)


                Array_graph = StrToByteArray(msjdds)
                Kill(source & "\graph.bin")


                file_graph = New FileStream(source & "\graph.bin", FileMode.Create, FileAccess.Write)
                file_graphWrite = New BinaryWriter(file_graph)
                With file_graphWrite
                    .Write(Array_graph)

                End With
                file_graph.Close()
                file_graph.Dispose()
            Next

            ' Here the old .sg is deleted before the new one is written. When the names are equal,
            ' the fresh file is therefore the one that survives.
            For Each ddsrenomme_sg In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "*.sg")
                DDS_sg = My.Computer.FileSystem.ReadAllBytes(ddsrenomme_sg)
                msjdds = ByteArrayToString(DDS_sg)
                msjdds = msjdds.Replace(NomOriginalFileNamedat, NewNameByUser)

                'replace \maj\ by \MAJ\
                changename_sg = NewNameByUser
                For i_sg = 0 To Len(NomOriginalFileNamedat_minmaj) - 1
                    If Char.IsUpper(NomOriginalFileNamedat_minmaj, i_sg) = True Then
                        Mid(changename_sg, i_sg + 1) = System.Char.ToUpper(CChar(Mid(changename_sg, i_sg + 1)))
                    End If
                Next
                msjdds = msjdds.Replace(NomOriginalFileNamedat_minmaj, changename_sg)


                Array_sg = StrToByteArray(msjdds)

                Kill(source & "\" & NomOriginalFileNamedat & ".sg")

                file_sg = New FileStream(source & "\" & NewNameByUser & ".sg", FileMode.Create, FileAccess.Write)
                file_sgWrite = New BinaryWriter(file_sg)
                With file_sgWrite
                    .Write(Array_sg)

                End With
                file_sg.Close()
                file_sg.Dispose()
            Next
            'list and convert  DDS TO MCDDS 
            For Each ddsMyCifilename In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchTopLevelOnly, "*.dds")
                ddsrenomme = My.Computer.FileSystem.GetFileInfo(ddsMyCifilename)
                ddsFileTab.Add(ddsrenomme.fullname)
                If PakUnpak.langue = "French" Then FormSgbinRepak.Status.Text = "Collecte des fichiers DDS : " & ddsrenomme.fullname
                If PakUnpak.langue = "English" Then FormSgbinRepak.Status.Text = "Collecting DDS files : " & ddsrenomme.fullname

                Application.DoEvents()
            Next

            FileNumber = ddsFileTab.Count
            For Fileindex = 0 To FileNumber - 1
                'lecture de chacun des ddsFile
                ddsFileArray = My.Computer.FileSystem.ReadAllBytes(ddsFileTab.Item(Fileindex))

                ' The wrapped array is the DDS length plus 16 bytes, with the DDS copied from
                ' offset 10 and six closing bytes after it. A 1000-byte DDS gives 1016 bytes.
                ReDim ddsFileArrayCc(ddsFileArray.Length - 1 + 10 + 6)
                ' Bytes 0 to 9 and the last six bytes are fixed values written as given. Bytes 6
                ' to 9 are overwritten below with the DDS length.
                ddsFileArrayCc(0) = 1
                ddsFileArrayCc(1) = 0
                ddsFileArrayCc(2) = 0
                ddsFileArrayCc(3) = 128
                ddsFileArrayCc(4) = 190
                ddsFileArrayCc(5) = 190
                ddsFileArrayCc(6) = 0
                ddsFileArrayCc(7) = 0
                ddsFileArrayCc(8) = 0
                ddsFileArrayCc(9) = 0
                Array.Copy(ddsFileArray, 0, ddsFileArrayCc, 10, ddsFileArray.Length)
                ddsFileArrayCc(UBound(ddsFileArrayCc) - 5) = 0
                ddsFileArrayCc(UBound(ddsFileArrayCc) - 4) = 0
                ddsFileArrayCc(UBound(ddsFileArrayCc) - 3) = 0
                ddsFileArrayCc(UBound(ddsFileArrayCc) - 2) = 0
                ddsFileArrayCc(UBound(ddsFileArrayCc) - 1) = 237
                ddsFileArrayCc(UBound(ddsFileArrayCc)) = 237


                ddsMyCipath = Nothing
                Dim ddsNamerepak As String = Path.GetFileName(ddsFileTab.Item(Fileindex))
                ' Drops the first six characters and the four-character extension:
                ' 123456tex_l1.dds becomes tex_l1. The wrapped file is written in the top level of
                ' source with no extension.
                ddsMyCipath = Right(ddsNamerepak, Len(ddsNamerepak) - 6)
                ddsMyCipath = Left(ddsMyCipath, Len(ddsMyCipath) - 4)
                ddsMyCiDir = source & "\" & ddsMyCipath
                ddsMyCi = New FileStream(ddsMyCiDir, FileMode.Create, FileAccess.Write)
                ddsMyCiBinaryWriter = New BinaryWriter(ddsMyCi)
                With ddsMyCiBinaryWriter
                    .Write(ddsFileArrayCc)
                    ' BinaryWriter writes the Int32 length little-endian into bytes 6 to 9, so a
                    ' 1000-byte DDS puts E8 03 00 00 there.
                    .Seek(6, SeekOrigin.Begin)
                    .Write(ddsFileArray.Length)

                End With

                ddsMyCi.Close()
                ddsMyCi.Dispose()
                ' Removing the original leaves only the wrapped copy for the pack step.
                Kill(ddsFileTab.Item(Fileindex))
                If PakUnpak.langue = "French" Then FormSgbinRepak.Status.Text = "Conversion DDS en MC-DDS: " & ddsMyCiDir
                If PakUnpak.langue = "English" Then FormSgbinRepak.Status.Text = "Converting DDS file to MC-DDS: " & ddsMyCiDir
                Application.DoEvents()
            Next


            ' Searches all subdirectories. Each match is moved into the top level of source with
            ' the old name replaced, so old_x becomes new_x. Path.GetFileName keeps only the last
            ' path segment of the concatenated string.
            For Each changename In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchAllSubDirectories, "*" & NomOriginalFileNamedat & "*")
                Dim filenameslash As Object = Path.GetFileName(source & "\" & changename)
                filenameslash = filenameslash.Replace(NomOriginalFileNamedat, NewNameByUser)
                Dim OriginalFileNameByUser As String
                OriginalFileNameByUser = source & "\" & filenameslash
                System.IO.File.Move(changename, OriginalFileNameByUser)
            Next


            ' The order of this list fixes the order of the data block and of the table entries.
            ' Lengths are stored as the boxed Long from FileInfo.
            For Each renomme In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                Fileinfo = My.Computer.FileSystem.GetFileInfo(renomme)
                FullName.Add(Fileinfo.fullname)
                originallength.Add(Fileinfo.length)
                If PakUnpak.langue = "French" Then FormSgbinRepak.Status.Text = "Collecte des fichiers : " & Fileinfo.fullname
                If PakUnpak.langue = "English" Then FormSgbinRepak.Status.Text = "Collecting files : " & Fileinfo.fullname
                Application.DoEvents()

            Next

            ReDim NameTabs(FullName.Count - 1)
            ReDim NameTabs_Length(FullName.Count - 1)
            ReDim compressedlength(FullName.Count - 1)
            ReDim originalposition(FullName.Count - 1)

            FTDatSize = FullName.Count
            Dim ProgressBarStatus As Integer = 0

            For Filetab = 0 To FTDatSize - 1
                NameTabs(Filetab) = Path.PathSeparator
                ' InStrRev is 1-based, so subtracting 1 gives the 0-based index of the last
                ' separator. For C:\src\a.bin, InStrRev gives 7, LastSeparator is 6, and Right
                ' takes 12 - 6 - 1 = 5 characters, giving a.bin. Only bare names go into the
                ' table.
                LastSeparator = InStrRev(FullName(Filetab), IO.Path.DirectorySeparatorChar) - 1
                NameTabs(Filetab) = Right(FullName(Filetab), Len(FullName(Filetab)) - LastSeparator - 1)
                ' The +1 counts the zero byte written after the name. It matches the byte count
                ' because ISO-8859-1 is a single-byte encoding.
                NameTabs_Length(Filetab) = Len(NameTabs(Filetab)) + 1
                ' Runs from 0 up to but not reaching 100: with four files the bar shows 0, 25, 50,
                ' 75.
                ProgressBarStatus = CInt(Filetab / FTDatSize * 100)
                FormSgbinRepak.ProgressBar.Value = ProgressBarStatus

                If PakUnpak.langue = "French" Then FormSgbinRepak.Status.Text = "Réorganisation fichiers (" & Filetab + 1 & " / " & FTDatSize & ") : " & NameTabs(Filetab)
                If PakUnpak.langue = "English" Then FormSgbinRepak.Status.Text = "Reorganization of files (" & Filetab + 1 & " / " & FTDatSize & ") : " & NameTabs(Filetab)
                Application.DoEvents()
            Next


            ' Seeking to 48 leaves room for the header, which can only be written once the hash
            ' and table offset are known.
            BinaryStream = New FileStream(target & "\" & NewNameByUser & ".sgbin", FileMode.Create, FileAccess.Write)

            BinaryStreamRepak = New BinaryWriter(BinaryStream)

            'datafile 
            BinaryStreamRepak.Seek(48, SeekOrigin.Begin)
            ' Running offset of the next entry inside the output file.
            PositionData = 48
            originalposition(0) = 48
            Dim ProgressBarStatus2 As Integer = 0

            For IndexFile = 0 To FTDatSize - 1

                SourceStream = New FileStream(FullName.Item(IndexFile), FileMode.Open, FileAccess.Read)
                ' The array is declared inside the loop, so each file gets a fresh buffer sized
                ' from the length recorded at collection time.
                Dim DataArray(originallength.Item(IndexFile) - 1) As Byte
                SourceStream.Seek(0, SeekOrigin.Begin)
                SourceStream.Read(DataArray, 0, originallength.Item(IndexFile))
                ' The return value is ignored. The stored length is taken from DataArray, which is
                ' replaced by the compressed bytes on success and keeps its original bytes
                ' otherwise.
                CompressBytes(DataArray)
                compressedlength(IndexFile) = DataArray.Length

                With BinaryStreamRepak
                    .Write(DataArray)
                End With
                ' Each offset is the previous one plus the previous compressed size. Files
                ' compressing to 100 and 200 bytes sit at 48 and 148, and the data ends at 348.
                If IndexFile < FTDatSize - 1 Then
                    PositionData = PositionData + compressedlength(IndexFile)
                    originalposition(IndexFile + 1) = PositionData
                End If
                SourceStream.Close()
                SourceStream.Dispose()

                ProgressBarStatus2 = CInt(IndexFile / FTDatSize * 100)
                FormSgbinRepak.ProgressBar.Value = ProgressBarStatus2

                FormSgbinRepak.Status.Text = "RePak (" & IndexFile + 1 & " / " & FTDatSize & ") : " & NameTabs(IndexFile)
                Application.DoEvents()
            Next

            'FT.Dat création
            BinaryStreamFT = New FileStream("FT.dat", FileMode.Create, FileAccess.Write)
            ' FT.dat is a relative path, so the temporary table is created in the process's
            ' current directory, not in source or target.
            BinaryStreamFTwrite = New BinaryWriter(BinaryStreamFT)
            BinaryStreamFTwrite.Seek(0, SeekOrigin.Begin)

            For index = 0 To FTDatSize - 1
                Dim OriginalLengthInt As Integer = originallength.Item(index)

                Dim NameTabsArray As Byte() = StrToByteArray(NameTabs(index))
                Dim Zero As Byte = 0
                Dim unknown02 As Byte = 1

                'recupere le SHA1 de chacun des fichiers
                SHAProvider = New SHA1CryptoServiceProvider
                fichier = System.IO.File.Open(FullName(index), FileMode.Open, FileAccess.Read, FileShare.Read)
                fichier.Position = 0
                ' The hash covers the uncompressed file on disk, not the bytes written to the
                ' archive.
                SHAHash = SHAProvider.ComputeHash(fichier)
                fichier.Close()
                fichier.Dispose()

                'écrit dans FT.dat
                With BinaryStreamFTwrite

                    ' Entry layout: compressed length, original length and offset as Int32 values;
                    ' the 20-byte SHA-1; the bytes 0, 1, 0, 0; the name length as an Int32; then
                    ' the name and a zero byte. For a.bin that is 40 + 6 = 46 bytes.
                    .Write(compressedlength(index))
                    .Write(OriginalLengthInt)
                    .Write(originalposition(index))
                    .Write(SHAHash)
                    .Write(Zero)
                    .Write(unknown02)
                    .Write(Zero)
                    .Write(Zero)
                    .Write(NameTabs_Length(index))
                    .Write(NameTabsArray)
                    .Write(Zero)
                End With
                Application.DoEvents()


            Next
            BinaryStreamFTwrite.Close()
            BinaryStreamFT.Close()
            BinaryStreamFT.Dispose()
            'fin creation FT.dat

            'import FT.dat dans sgbin
            Dim FTArray As Byte() = My.Computer.FileSystem.ReadAllBytes("FT.dat")
            Dim KeyHash As Byte() = New Byte() {0, 0, 0, 0, _
                                                0, 0, 0, 0, _
                                                0, 0, 0, 0, _
                                                0, 0, 0, 0}
            ' The return value is ignored because FTArray itself is encrypted in place.
            RC4EnDeCrypt(FTArray, KeyHash)

            Dim DatLength As Integer = 0
            BinaryStream.Close()
            BinaryStream.Dispose()
            ' The stream is closed first so that buffered data reaches the disk. The length then
            ' equals 48 plus all compressed sizes, which is the offset where the table begins,
            ' such as 348 in the example above.
            DatLength = FileLen(target & "\" & NewNameByUser & ".sgbin")

            Dim BinaryStreamDat As FileStream = New FileStream(target & "\" & NewNameByUser & ".sgbin", FileMode.Open, FileAccess.Write)

            Dim BinaryStreamDatAppend As BinaryWriter = New BinaryWriter(BinaryStreamDat)
            ' The encrypted table is appended right after the data block.
            BinaryStreamDatAppend.Seek(0, SeekOrigin.End)
            With BinaryStreamDatAppend
                .Write(FTArray)

            End With
            BinaryStreamDatAppend.Close()

            'compute SHA1 of dat block from 48 bytes

            SHAProvider2 = New SHA1CryptoServiceProvider
            fichier = System.IO.File.Open(target & "\" & NewNameByUser & ".sgbin", FileMode.Open)
            ' The hash covers the data and the table from offset 48 to the end. The header lies
            ' before offset 48, so writing it afterwards does not change the hashed bytes.
            fichier.Position = 48
            SHAHash2 = SHAProvider2.ComputeHash(fichier)
            fichier.Close()
            fichier.Dispose()

            BinaryStreamDat = New FileStream(target & "\" & NewNameByUser & ".sgbin", FileMode.Open, FileAccess.Write)
            Dim BinaryStreamDat2 = New BinaryWriter(BinaryStreamDat)

            BinaryStreamDat2.Seek(0, SeekOrigin.Begin)

            ' Header layout: the 4-byte MCPK magic, version, built, the 20-byte hash, the table
            ' offset and the file count. That is 40 bytes, and bytes 40 to 47 are not written by
            ' this method.
            Dim strmcp As String = "MCPK"
            Dim cp As Byte() = StrToByteArray(strmcp)


            With BinaryStreamDat2


                .Write(cp)
                .Write(version)
                .Write(built)
                .Write(SHAHash2)
                .Write(DatLength)
                .Write(FTDatSize)

            End With
            BinaryStreamDat2.Close()

            BinaryStream.Close()
            BinaryStream.Dispose()

            ' Removes the temporary table once its encrypted copy is inside the archive.
            Kill("FT.dat")

            If PakUnpak.langue = "French" Then MsgBox("Le fichier SGBIN a été créé.", MsgBoxStyle.OkOnly, "Job Terminé")
            If PakUnpak.langue = "English" Then MsgBox("SGBIN file is created.", MsgBoxStyle.OkOnly, "Job done")
        End If
    End Function
#End Region

End Class
