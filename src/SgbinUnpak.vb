Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms

Public Class SgbinUnpak

    ''' <summary>
    ''' Standard zlib return codes; uncompress yields Z_OK on success, and anything not listed below
    ''' falls through to the success branch in SGBINunPak.
    ''' </summary>
    Const Z_OK = 0
    Const Z_DATA_ERROR = -3
    Const Z_MEM_ERROR = -4
    Const Z_BUF_ERROR = -5

    ''' <summary>
    ''' ANSI Win32 INI writer; it creates the file and section if needed and replaces an existing
    ''' key's value.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal sSectionName As String, ByVal sKeyName As String, ByVal sString As String, ByVal sFileName As String) As Integer

    ''' <summary>
    ''' zlib uncompress: destLen goes in as the capacity the caller claims for dest and comes back
    ''' as the number of bytes actually written.
    ''' </summary>
    <DllImport("zlib1.DLL", EntryPoint:="uncompress")> _
    Friend Shared Function UncompressByteArray(ByVal dest As Byte(), ByRef destLen As Int32, ByVal src As Byte(), _
    ByVal srcLen As Int32) As Int32
    End Function

    Private Declare Function compress Lib "zlib1.dll" ( _
ByVal dest As Byte, ByVal destLen As IntPtr, ByVal src As IntPtr, ByVal srcLen As Int64) As Int64

    Private Declare Function uncompress Lib "zlib1.dll" ( _
        ByVal dest() As Byte, _
        ByRef destLen As Int32, _
        ByVal src() As Byte, _
        ByVal srcLen As Int32 _
    ) As Int32


    ''' <summary>
    ''' Shared between DDSfile and its caller: DDSfile sets it on each call, either to the
    ''' four-character format code or to Nothing, and SGBINunPak reads it right after to choose the
    ''' output name.
    ''' </summary>
    Dim DDSformat As String = Nothing

    ''' <summary>
    ''' RC4 keystream applied by XOR, so the same call both encrypts and decrypts; the input array
    ''' is changed in place and that same array is returned.
    ''' </summary>
    Public Shared Function RC4EnDeCrypt(ByVal plaintxt() As Byte, ByVal password() As Byte) As Byte()
        Dim i, a, j, k As Integer, temp As Integer
        Dim cipherref(plaintxt.Length) As Byte
        Dim box(256) As Integer
        i = 0 : j = 0
        Call RC4Initialize(password, box)
        ' Keystream generation: each step advances i, mixes j, swaps the two box entries and XORs
        ' the byte they select into the data.
        For a = 0 To plaintxt.Length - 1
            i = (i + 1) Mod 256
            j = (j + box(i)) Mod 256
            temp = box(i) : box(i) = box(j) : box(j) = temp
            k = box((box(i) + box(j)) Mod 256)
            plaintxt(a) = plaintxt(a) Xor CByte(k)
        Next a
        Return plaintxt
    End Function

    ''' <summary>
    ''' Key scheduling: fills the box with 0 to 255, then swaps entries driven by the key bytes,
    ''' cycling the key when it is shorter than 256.
    ''' </summary>
    Protected Shared Sub RC4Initialize(ByVal key() As Byte, ByRef sbox() As Integer)
        Dim i, j, Temp, KeyLength As Integer
        KeyLength = key.Length
        For i = 0 To 255 Step 1
            sbox(i) = i
        Next i
        j = 0 : i = 0
        For i = 0 To 255
            j = (j + sbox(i) + key(i Mod KeyLength)) Mod 256
            Temp = sbox(i) : sbox(i) = sbox(j) : sbox(j) = Temp
        Next i
    End Sub

    ''' <summary>
    ''' Unwraps a texture entry: when the DDS magic sits at offset 10, it returns just the embedded
    ''' DDS bytes and records their format; otherwise it returns the input unchanged.
    ''' </summary>
    Public Function DDSfile(ByVal data() As Byte) As Byte()
        DDSformat = Nothing
        ' Arrays of 98 bytes or fewer can't reach the format field, so they are treated as not
        ' DDS.
        Dim isDDS As String = If(data.Length > 97, Chr(data(10)) & Chr(data(11)) & Chr(data(12)), "")
        If isDDS = "DDS" Then
            ' Offset 94 is offset 84 inside the DDS file, its pixel-format FourCC, for example
            ' "DXT1" or "DXT5".
            DDSformat = Chr(data(94)) & Chr(data(95)) & Chr(data(96)) & Chr(data(97))
            ' Bytes 6 to 9 hold the texture's length; the bytes after it close the wrapper.
            Dim DDSdata(BitConverter.ToInt32(data, 6) - 1) As Byte
            Array.Copy(data, 10, DDSdata, 0, DDSdata.Length)
            Return DDSdata
        Else
            Return data
        End If

    End Function

    ''' <summary>
    ''' Uses the system default code page, so bytes written by StrToByteArray round-trip here.
    ''' </summary>
    Public Function bytesToString(ByVal bytes() As Byte) As String
        Dim str As String
        Dim enc As Encoding = Encoding.Default
        str = enc.GetString(bytes)
        Return str
    End Function

    ''' <summary>
    ''' Resolves an entry name under the base folder and throws IOException when the result lands
    ''' outside it; for example "..\x.bin" resolves to the base's parent and is rejected.
    ''' </summary>
    Friend Shared Function EntryOutputPath(ByVal baseFolder As String, ByVal entryName As String) As String
        ' The trailing separator keeps a sibling folder such as "outX" from passing the prefix
        ' test for "out".
        Dim baseFull As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(Path.Combine(baseFull, entryName))
        If Not fullPath.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Invalid entry name: " & entryName)
        End If
        Return fullPath
    End Function

    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim enc As Encoding = Encoding.Default
        Return enc.GetBytes(str)
    End Function

    ''' <summary>
    ''' Reads the first four bytes as a little-endian unsigned value by building a hex string with
    ''' the last byte first.
    ''' </summary>
    Public Function ArrayToOffset(ByVal data() As Byte) As Integer

        Dim a As Long = CLng(data(0))
        Dim b As Long = CLng(data(1))
        Dim c As Long = CLng(data(2))
        Dim d As Long = CLng(data(3))
        ' Each byte becomes two hex digits; bytes 10 02 00 00 give "00000210".
        Dim str As String = IIf(d < 16, "0", "") & Hex(d) + IIf(c < 16, "0", "") & Hex(c) + IIf(b < 16, "0", "") & Hex(b) + IIf(a < 16, "0", "") & Hex(a)
        ' "&H00000210" converts to 528.
        Dim result As Integer = CLng("&H" & str)

        Return result
    End Function


    ''' <summary>
    ''' Unpacks an MCPK archive into a folder named after the source file inside target, then
    ''' records names of "_l1" files in an INI file there.
    ''' </summary>
    Function SGBINunPak(ByVal source As String, ByVal target As String) As Byte
        Dim sourcelength As Integer = FileLen(source)
        Dim headerArray(3) As Byte

        ' Opened before the Try, so the Finally block closes it on every exit path, including the
        ' early exits on decompression errors.
        Dim fsIn As New FileStream(source, FileMode.Open, FileAccess.Read)
        fsIn.Read(headerArray, 0, 4)

        Try

            Dim entetefichier As String = ""
            For i As Integer = 0 To 3
                entetefichier += Chr(headerArray(i))
            Next

            If entetefichier <> "MCPK" Then
                If PakUnpak.langue = "French" Then
                    MsgBox("Ce fichier n'est pas un fichier Cities XL SGBIN", MsgBoxStyle.OkOnly, "Attention !")
                    PakUnpak.Status.Text = "Prêt !"
                End If

                If PakUnpak.langue = "English" Then
                    MsgBox("This file is not a Cities XL SGBIN file", MsgBoxStyle.OkOnly, "Warning !")
                    PakUnpak.Status.Text = "Ready !"
                End If
                PakUnpak.ProgressBar.Value = 0
                PakUnpak.Refresh()

                fsIn.Close()
                Exit Function
            Else
                ' Offset 32 holds the index offset, followed by the entry count.
                fsIn.Seek(32, SeekOrigin.Begin)

                Dim offsetheaderbytes(3) As Byte
                fsIn.Read(offsetheaderbytes, 0, 4)
                Dim nbrentrie(3) As Byte
                fsIn.Read(nbrentrie, 0, 4)

                Dim offsetheader As Integer = ArrayToOffset(offsetheaderbytes)
                Dim nbrofentrie As Integer = ArrayToOffset(nbrentrie)


                ' The index is taken to run from its offset to the end of the file.
                Dim sizeheader As Integer = sourcelength - offsetheader

                Dim header(sizeheader - 1) As Byte
                fsIn.Seek(offsetheader, SeekOrigin.Begin)
                fsIn.Read(header, 0, sizeheader)

                Dim key(15) As Byte
                key(0) = 0
                key(1) = 0
                key(2) = 0
                key(3) = 0
                key(4) = 0
                key(5) = 0
                key(6) = 0
                key(7) = 0
                key(8) = 0
                key(9) = 0
                key(10) = 0
                key(11) = 0
                key(12) = 0
                key(13) = 0
                key(14) = 0
                key(15) = 0

                ' Decrypts the index in place; the returned array is the same one, so ignoring it
                ' is harmless.
                RC4EnDeCrypt(header, key)


                Dim compressedsizebytes(3) As Byte
                Dim finalsizebytes(3) As Byte
                Dim fileoffset(3) As Byte
                Dim hashflags(23) As Byte
                Dim namelength(3) As Byte


                Dim progress As Integer = 0
                Dim fileoffseth As Integer = 0

                ' Each record is compressed size, final size, data offset, 24 bytes, name length,
                ' then the name; a name length of 9 gives 8 name bytes plus one trailing byte, 49
                ' bytes in all.
                For fnumber = 0 To nbrofentrie - 1
                    Array.Copy(header, fileoffseth, compressedsizebytes, 0, 4) 'On trie le header
                    fileoffseth += 4
                    Array.Copy(header, fileoffseth, finalsizebytes, 0, 4)
                    fileoffseth += 4
                    Array.Copy(header, fileoffseth, fileoffset, 0, 4)
                    fileoffseth += 4
                    Array.Copy(header, fileoffseth, hashflags, 0, 24)
                    fileoffseth += 24
                    Array.Copy(header, fileoffseth, namelength, 0, 4)
                    fileoffseth += 4

                    Dim compressedsize As Integer = ArrayToOffset(compressedsizebytes)
                    Dim finalsize As Integer = ArrayToOffset(finalsizebytes)
                    Dim foffset As Integer = ArrayToOffset(fileoffset)
                    Dim flengh As Integer = ArrayToOffset(namelength)
                    ' Sized flengh - 1 so the name's trailing byte is left out of the string.
                    Dim fname(flengh - 1 - 1) As Byte

                    Array.Copy(header, fileoffseth, fname, 0, flengh - 1)
                    fileoffseth += (flengh - 1)
                    Dim FileName As String = bytesToString(fname)
                    ' Consumes the byte after the name so fileoffseth lands on the next record.
                    Array.Copy(header, fileoffseth, hashflags, 0, 1)
                    fileoffseth += 1

                    fsIn.Seek(foffset, SeekOrigin.Begin)

                    Dim compressedData(0 To compressedsize - 1) As Byte
                    fsIn.Read(compressedData, 0, compressedsize)

                    ' Buffer with headroom over the expected size: finalsize 1000 gives 1112, so
                    ' the array holds 1113 bytes.
                    Dim uncompresseddatasize As Integer = CInt(finalsize + finalsize * 0.1 + 12)
                    Dim uncompresseddata(uncompresseddatasize) As Byte

                    ' Equal sizes mark an entry stored without compression, which is written as
                    ' read.
                    If compressedsize <> finalsize Then

                        Dim ret As Integer


                        ' finalsize is passed ByRef and is replaced by the byte count zlib
                        ' produced.
                        ret = UncompressByteArray(uncompresseddata, finalsize, compressedData, compressedsize)


                        Select Case ret
                            Case Z_MEM_ERROR
                                MsgBox("Insufficient memory", MsgBoxStyle.Exclamation, "Compression Error")
                                Exit Function

                            Case Z_BUF_ERROR
                                MsgBox("Buffer too small", MsgBoxStyle.Exclamation, "Compression Error")
                                Exit Function

                            Case Z_DATA_ERROR
                                MsgBox("Input file corrupted", MsgBoxStyle.Exclamation, "Compression Error")
                                Exit Function

                            Case Else
                                ' Trims the buffer to the real decompressed length before
                                ' unwrapping.
                                ReDim Preserve uncompresseddata(finalsize - 1)
                                uncompresseddata = DDSfile(uncompresseddata)
                                ' Only these two formats get renamed; "tex" becomes
                                ' "(DXT5)tex.dds".
                                If DDSformat = "DXT1" Or DDSformat = "DXT5" Then
                                    FileName = "(" & DDSformat & ")" & FileName & ".dds"
                                End If

                                ' Output folder is target plus the source name without extension;
                                ' CreateDirectory does nothing if it already exists.
                                Dim pathsgbin As String = target & "\" & Path.GetFileNameWithoutExtension(source)
                                Directory.CreateDirectory(pathsgbin)
                                ' FileMode.Create overwrites an existing file of the same name.
                                Dim OutputFileStream As FileStream = New FileStream(EntryOutputPath(pathsgbin, FileName), FileMode.Create, FileAccess.Write)
                                With New BinaryWriter(OutputFileStream)
                                    .Write(uncompresseddata)
                                    .Close()
                                End With
                                OutputFileStream.Close()

                        End Select
                    Else
                        compressedData = DDSfile(compressedData)
                        If DDSformat = "DXT1" Or DDSformat = "DXT5" Then
                            FileName = "(" & DDSformat & ")" & FileName & ".dds"
                        End If

                        Dim pathsgbin As String = target & "\" & Path.GetFileNameWithoutExtension(source)
                        Directory.CreateDirectory(pathsgbin)
                        Dim OutputFileStream As FileStream = New FileStream(EntryOutputPath(pathsgbin, FileName), FileMode.Create, FileAccess.Write)
                        With New BinaryWriter(OutputFileStream)
                            .Write(compressedData)
                            .Close()
                        End With
                        OutputFileStream.Close()

                    End If

                    ' Computed before this entry counts as done, so with 4 entries the bar shows
                    ' 0, 25, 50 and 75, while the status text shows 1 to 4.
                    progress = CInt(fnumber / nbrofentrie * 100)
                    FormSgbinUnpak.ProgressBar.Value = progress
                    FormSgbinUnpak.Status.Text = "UnPak (" & fnumber + 1 & " / " & nbrofentrie & ") : " & FileName
                    ' Lets the form repaint during the loop.
                    Application.DoEvents()
                Next

                Dim FileNameOri As String
                FileNameOri = target & "\" & Path.GetFileNameWithoutExtension(source) & "\FileName.dat"

                Dim OriginalNameMinMaj As String = ""

                ' Every file ending in "_l1" writes the same two keys, so when there are several,
                ' the last one found wins.
                For Each foundFile As String In My.Computer.FileSystem.GetFiles _
                (target & "\" & Path.GetFileNameWithoutExtension(source), _
                 FileIO.SearchOption.SearchAllSubDirectories, "*_l1")
                    WritePrivateProfileString("SGBINinfo", "OriginalName", Path.GetFileName(foundFile), FileNameOri)

                    Dim fsInSgob As New FileStream(foundFile, FileMode.Open, FileAccess.Read)
                    fsInSgob.Seek(87, SeekOrigin.Begin)
                    ' Reads as many bytes as the file name has, less 3, from offset 87; "abc_l1"
                    ' gives 3 bytes.
                    Dim FilePathSgob(CInt(Len(Path.GetFileName(foundFile)) - 3 - 1)) As Byte
                    fsInSgob.Read(FilePathSgob, 0, Len(Path.GetFileName(foundFile)) - 3)
                    OriginalNameMinMaj = bytesToString(FilePathSgob)
                    WritePrivateProfileString("SGBINinfo", "OriginalNameMinMaj", OriginalNameMinMaj, FileNameOri)
                    fsInSgob.Close()
                    fsInSgob.Dispose()

                Next

                fsIn.Close()
                fsIn.Dispose()

            End If
        Catch oFE As FileNotFoundException
            Throw
        Catch oEX As Exception
            Throw
        Finally
            ' Runs on success, on rethrown errors and on each Exit Function inside the Try.
            fsIn.Close()
        End Try

        If PakUnpak.langue = "French" Then
            FormSgbinUnpak.Status.Text = "Prêt !"
        End If

        If PakUnpak.langue = "English" Then
            FormSgbinUnpak.Status.Text = "Ready !"
        End If

        FormSgbinUnpak.ProgressBar.Value = 0
        FormSgbinUnpak.Refresh()

        ' The completion message is skipped while UnpakFullGame is visible.
        If UnpakFullGame.Visible = True Then
        Else
            If PakUnpak.langue = "French" Then
                MsgBox("Les fichiers sont décompressés", MsgBoxStyle.OkOnly, "Job Terminé")
            End If

            If PakUnpak.langue = "English" Then
                MsgBox("All files are uncompressed", MsgBoxStyle.OkOnly, "Job done")
            End If
        End If

    End Function

End Class
