Imports Microsoft
Imports System.IO
Imports System.IO.FileStream
Imports System.IO.BinaryReader
Imports System.IO.BinaryWriter
Imports System.Text
Imports System.Math
Imports System.String
Imports System.Byte
Imports System.Security.Cryptography
Imports System.Windows.Forms.Application
Imports System.Runtime.InteropServices


''' <summary>
''' Reads an "MCPK" pak in the layout ExportCity.Pak writes, decrypts its file table, inflates each
''' entry into a save file under target, then patches target's cities.cxl with a filled-in XML
''' template for the chosen region and map.
''' </summary>
Public Class VilleImport

    ' ZLib constants.
    Private Const Z_OK As Integer = 0

    Private Const Z_DATA_ERROR As Integer = -3 ' Data is corrupt.
    Private Const Z_MEM_ERROR As Integer = -4 ' Insufficient memory
    Private Const Z_BUF_ERROR As Integer = -5 ' Dest buffer too small

    ''' <summary>
    ''' zlib's uncompress: destLen goes in as the capacity of dest and comes back as the number of
    ''' bytes produced; 0 means success and -3, -4 and -5 are the error codes named above.
    ''' </summary>
    <DllImport("zlib1.DLL", EntryPoint:="uncompress", SetLastError:=False)> _
    Friend Shared Function UncompressByteArray(ByVal dest As Byte(),  ByRef destLen As Int32, _
     ByVal src As Byte(), _
     ByVal srcLen As Int32) As Int32
    End Function

    Private Declare Function compress Lib "zlib1.dll" (ByVal dest As Byte, ByVal destLen As IntPtr, ByVal src As IntPtr, ByVal srcLen As Int64) As Int64

    Private Declare Function uncompress Lib "zlib1.dll" (ByVal dest As Byte(), ByRef destLen As System.Int32, ByVal src As Byte(), ByVal srcLen As System.Int32) As Int32

    ''' <summary>
    ''' The same in-place RC4 XOR as in ExportCity: decrypting is the same call as encrypting, and
    ''' the array passed in is overwritten.
    ''' </summary>
    Public Shared Function RC4EnDeCrypt(ByVal plaintxt As Byte(), _
    ByVal password As Byte()) As Byte()
        Dim a As Integer
        Dim cipher(plaintxt.Length) As Byte
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim temp As Integer
        Dim sbox(256) As Integer
        i = 0
        j = 0
        ' Initialize substitution table.
        RC4Initialize(password, sbox)
        ' Loop through the byte array, enciphering/deciphering each byte.
        For a = 0 To plaintxt.Length - 1
            i = (i + 1) Mod 256
            j = (j + sbox(i)) Mod 256
            ' Rearrange the values in the substitution table.
            temp = sbox(i)
            sbox(i) = sbox(j)
            sbox(j) = temp
            ' Determine which substitution table element to use.
            k = sbox((sbox(i) + sbox(j)) Mod 256)
            ' Encipher/decipher the byte and add it to the encrypted value array.
            plaintxt(a) = plaintxt(a) Xor Convert.ToByte(k)
        Next
        Return plaintxt
    End Function
    ''' <summary>
    ''' Key schedule: identity table, then 256 key-driven swaps that cycle through the key bytes.
    ''' </summary>
    Protected Shared Sub RC4Initialize(ByVal key As Byte(), _
    ByRef sbox() As Integer)
        Dim a, j, temp As Integer
        Dim keylength As Integer = key.Length
        For a = 0 To 255
            sbox(a) = a
        Next
        j = 0
        For a = 0 To 255
            j = (j + sbox(a) + key(a Mod keylength)) Mod 256
            'Swap byte
            temp = sbox(a)
            sbox(a) = sbox(j)
            sbox(j) = temp
        Next
    End Sub


    ''' <summary>
    ''' Decodes with Encoding.Default, matching StrToByteArray and the export side.
    ''' </summary>
    Public Function bytesToString(ByVal bytes() As Byte) As String
        Dim encoder As System.Text.Encoding = System.Text.Encoding.Default
        Return encoder.GetString(bytes)
    End Function

    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Return encoding.GetBytes(str)
    End Function
'-Little endian Function
    Public Function ArrayToOffset(ByVal data As Byte()) As Integer

        Dim a As Long
        Dim b As Long
        Dim c As Long
        Dim d As Long
        Dim d1 As String
        Dim ofs As Integer

        a = CLng(data(0))
        b = CLng(data(1))
        c = CLng(data(2))
        d = CLng(data(3))
        ' Reads data(0..3) as a little-endian 32-bit value by writing the bytes as hex from
        ' data(3) down to data(0) and parsing the result. Each byte below 16 gets a leading "0" so
        ' it takes two digits. Example: bytes 01 0A 00 00 give "00000A01", which is 2561; without
        ' the padding they would give "00A1", which is 161.
        d1 = IIf(d < 16, "0", "") & Hex(d) + IIf(c < 16, "0", "") & Hex(c) + IIf(b < 16, "0", "") & Hex(b) + IIf(a < 16, "0", "") & Hex(a)
        ofs = CLng("&H" & d1)

        Return ofs
    End Function

''' <summary>
''' Unpacks source into target and writes the entries under a name built from RegionX and MapY. On a
''' wrong magic, a negative size or a zlib error it jumps to outcitiesxl, which skips the completion
''' message.
''' </summary>
Public Function UnPak(ByVal source As String, ByVal target As String, ByVal CityName as String, ByVal RegionX As String, ByVal MapY As String) As Byte

        '---------------------------------------------------------------
        ' Pour le fonctionnement en solosaveregion.
        ' Les variables X et Y (exemple : solosaveregion20map33.sol) sont récupérées avec Dir[e] - Dialog Box Explorer[e]
        ' Elles vont permettre de créer le fichier "cities.cxl" à la bonne position de la map (pas possible de le changer après...)

        Dim NumRegionX As Integer = CType(Val(RegionX), Integer)
        Dim FilenameSolo As String
        Dim NumMapY As Integer = CType(Val(MapY), Integer)
        Dim Solofilename As String
        Dim FileLength As Integer
        Dim xml() As Byte
        Dim Template() As Byte
        Dim TemplateString As String

        Dim s As FileStream
        Dim FileName As String
        Dim BinaireCompresse() As Byte
        Dim TotalFT As Integer

        'Définition template xml
        Solofilename = "solosaveregion" & CStr(NumRegionX) & "map" & CStr(NumMapY) & ".sol"
        ' This mixed-case name goes into the template, while the lower-case Solofilename names the
        ' file written to disk. With RegionX "20" and MapY "33" they are
        ' "SoloSaveRegion20Map33.sol" and "solosaveregion20map33.sol"; Val turns non-numeric input
        ' into 0.
        FilenameSolo = "SoloSaveRegion" & CStr(NumRegionX) & "Map" & CStr(NumMapY) & ".sol"
        ' Template.dat must sit in the application's startup folder; Replace substitutes every
        ' occurrence of each placeholder.
        Template = My.Computer.FileSystem.ReadAllBytes(Application.StartupPath & "\Template.dat")
        TemplateString = bytesToString(Template)
        TemplateString = TemplateString.Replace("(FileName)", FilenameSolo)
        TemplateString = TemplateString.Replace("(NomVille)", CityName)
        TemplateString = TemplateString.Replace("(X)", CStr(NumRegionX))
        TemplateString = TemplateString.Replace("(Y)", CStr(NumMapY))
        xml = StrToByteArray(TemplateString)
        'Fin template xml

        FileLength = CInt(FileLen(source))

        Dim BinArray(3) As Byte

        'Vérification type de fichier
        s = New FileStream(source, FileMode.Open, FileAccess.Read)
        s.Read(BinArray, 0, 4)

        Try
            Dim Verif As String = ""
            Dim Cnt As Integer
            For cnt = 0 To 3

                ' The first four bytes must spell the ASCII magic "MCPK", which Pak writes first.
                Verif &= Chr(BinArray(cnt))

            Next

            If Verif <> "MCPK" Then
                If My.Forms.PakUnpak.langue = "French" Then
                    MsgBox("Ce fichier n'est pas un fichier Cities XL Pak/Patch", MsgBoxStyle.OkOnly, "Attention !")
                    My.Forms.PakUnpak.Status.Text = "Prêt !"
                End If
                If My.Forms.PakUnpak.langue = "English" Then
                    MsgBox("This file is not a Cities XL Pak/Patch file", MsgBoxStyle.OkOnly, "Warning !")
                    My.Forms.PakUnpak.Status.Text = "Ready !"
                End If
                My.Forms.PakUnpak.ProgressBar.Value = 0

                My.Forms.PakUnpak.Refresh()

                s.Close()
                ' Leaving the Try by GoTo still runs the Finally block.
                GoTo outcitiesxl

            End If

            ' After the 4-byte magic, the two 4-byte numbers and the 20-byte hash, offset 32 holds
            ' the table position and 36 the entry count.
            s.Seek(32, SeekOrigin.Begin)
            Dim posByte(3) As Byte
            s.Read(posByte, 0, 4)
            Dim FileCountByte(3) As Byte
            s.Read(FileCountByte, 0, 4)
            Dim POSFC As Integer = ArrayToOffset(posByte)
            Dim FileCount As Integer = ArrayToOffset(FileCountByte)

            'Lecture de la table des fichiers
            TotalFT = FileLength - POSFC
            ' The table is everything from its offset to the end of the file; a 5000-byte pak with
            ' the table at 4900 gives 100 bytes.
            Dim Entete(TotalFT - 1) As Byte
            s.Seek(POSFC, SeekOrigin.Begin)
            s.Read(Entete, 0, TotalFT)

            ' RC4 key of the pak format: put the 16 key bytes here
            Dim RC4Key(15) As Byte
            RC4Key(0) = &H0
            RC4Key(1) = &H0
            RC4Key(2) = &H0
            RC4Key(3) = &H0
            RC4Key(4) = &H0
            RC4Key(5) = &H0
            RC4Key(6) = &H0
            RC4Key(7) = &H0
            RC4Key(8) = &H0
            RC4Key(9) = &H0
            RC4Key(10) = &H0
            RC4Key(11) = &H0
            RC4Key(12) = &H0
            RC4Key(13) = &H0
            RC4Key(14) = &H0
            RC4Key(15) = &H0
            ' Decrypts Entete in place; the entries below make sense only when RC4Key matches the
            ' key the table was encrypted with.
            RC4EnDeCrypt(Entete, RC4Key)

            'Définition des variables
            Dim x As Integer
            Dim CompressedSizeBytes(3) As Byte
            Dim OriginalSizeBytes(3) As Byte
            Dim PositionBytes(3) As Byte
            Dim HashFlags(23) As Byte
            Dim FileNameLengthBytes(3) As Byte
            Dim ByteCount As Integer
            Dim FileIndex As Integer
            Dim CompressedSize As Integer
            Dim OriginalSize As Integer
            Dim FilePosition As Integer
            Dim FileNameLenght As Integer
            Dim FileNameArray() As Byte
            Dim LongueurBuffer As Integer
            Dim UncompressedArray() As Byte
            Dim outFileCities As FileStream
            Dim writer As BinaryWriter
            x = 0
            ByteCount = 0
            ' ByteCount walks the entries back to back: 40 fixed bytes (three 4-byte numbers, 24
            ' bytes of hash and flags, the 4-byte name length), then the name, then one terminator
            ' byte.
            For FileIndex = 0 To (FileCount - 1)


                Array.Copy(Entete, ByteCount, CompressedSizeBytes, 0, 4)
                ByteCount = ByteCount + 4
                Array.Copy(Entete, ByteCount, OriginalSizeBytes, 0, 4)
                ByteCount = ByteCount + 4
                Array.Copy(Entete, ByteCount, PositionBytes, 0, 4)
                ByteCount = ByteCount + 4
                ' HashFlags takes the 20-byte SHA-1 plus the four flag bytes; here they are only
                ' stepped over.
                Array.Copy(Entete, ByteCount, HashFlags, 0, 24)
                ByteCount = ByteCount + 24
                Array.Copy(Entete, ByteCount, FileNameLengthBytes, 0, 4)
                ByteCount = ByteCount + 4

                CompressedSize = ArrayToOffset(CompressedSizeBytes)
                OriginalSize = ArrayToOffset(OriginalSizeBytes)
                FilePosition = ArrayToOffset(PositionBytes)
                FileNameLenght = ArrayToOffset(FileNameLengthBytes)

                ' The stored length counts the terminator, so only length - 1 bytes are the name:
                ' a stored 6 for "b.sav" gives indexes 0 to 4.
                ReDim FileNameArray(0 To CInt(FileNameLenght - 1 - 1))
                Array.Copy(Entete, ByteCount, FileNameArray, 0, FileNameLenght - 1)
                ByteCount = ByteCount + FileNameLenght - 1
                FileName = bytesToString(FileNameArray)

                ' Steps over the zero terminator, with HashFlags reused as scratch space.
                Array.Copy(Entete, ByteCount, HashFlags, 0, 1)
                ByteCount = ByteCount + 1

                s.Seek(FilePosition, SeekOrigin.Begin)

                ' Negative sizes stop the import with a message before any buffer is sized from
                ' them.
                If CompressedSize < 0 OrElse OriginalSize < 0 Then
                    MsgBox("Input file corrupted", MsgBoxStyle.Exclamation, "Compression Error")
                    GoTo outcitiesxl
                End If

                ReDim BinaireCompresse(0 To CompressedSize - 1)
                s.Read(BinaireCompresse, 0, CompressedSize)

                'BUFFER ne doit pas être trop juste ou trop long
                LongueurBuffer = CType((OriginalSize + (OriginalSize * 0.1) + 12), Integer)
                ' The buffer holds OriginalSize plus 10% plus 12 bytes, so 1000 gives 1112 and
                ' 1113 elements, but zlib is told only OriginalSize bytes of room through destLen.
                ReDim UncompressedArray(0 To LongueurBuffer)

                ' Equal sizes are treated as an uncompressed entry, and its bytes are written out
                ' as read.
                If CompressedSize <> OriginalSize Then
                    ' OriginalSize is passed ByRef as destLen, so after success it holds the
                    ' number of bytes zlib produced, which the trim in Case Else uses.
                    Select Case UncompressByteArray(UncompressedArray, OriginalSize, BinaireCompresse, CompressedSize)
                        Case Z_MEM_ERROR ' Insufficient memory
                            MsgBox("Insufficient memory", MsgBoxStyle.Exclamation, "Compression Error")
                            GoTo outcitiesxl
                        Case Z_BUF_ERROR ' Destination buffer is too small.
                            MsgBox("Buffer too small", MsgBoxStyle.Exclamation, "Compression Error")
                            GoTo outcitiesxl
                        Case Z_DATA_ERROR ' The source byte was corrupted.
                            MsgBox("Input file corrupted", MsgBoxStyle.Exclamation, "Compression Error")
                            GoTo outcitiesxl

                        Case Else
                            ReDim Preserve UncompressedArray(0 To OriginalSize - 1)
                            ' Every entry goes to the same path with FileMode.Create, so each one
                            ' replaces the previous and the file ends up holding the last entry.
                            outFileCities = New FileStream(target & "\" & Solofilename, FileMode.Create, FileAccess.Write)
                            writer = New BinaryWriter(outFileCities)
                            With writer
                                .Write(UncompressedArray)
                                writer.Close()
                            End With
                            outFileCities.Close()
                    End Select
                Else
                    outFileCities = New FileStream(target & "\" & Solofilename, FileMode.Create, FileAccess.Write)
                    writer = New BinaryWriter(outFileCities)
                    With writer
                        .Write(BinaireCompresse)
                        writer.Close()
                    End With
                    outFileCities.Close()
                End If


                    ' Progress is computed before the current entry is counted, so with 4 entries
                    ' it shows 0, 25, 50 and 75, while the status text shows the 1-based index.
                    x = CInt(((CDbl(FileIndex) / CDbl(FileCount)) * 100))
                    My.Forms.PakUnpak.ProgressBar.Value = x
                    My.Forms.PakUnpak.Status.Text = "UnPak " & "(" & CStr(FileIndex + 1) & " / " & CStr(FileCount) & ")" & " : " & FileName
                    Application.DoEvents()



                Next

                Dim CitiesXL As FileStream
                Dim sw3 As BinaryWriter
                ' cities.cxl must already exist in target; FileMode.Open throws if it does not.
                CitiesXL = New FileStream(target & "\cities.cxl", FileMode.Open, FileAccess.Write)
                sw3 = New BinaryWriter(CitiesXL)
                ' The xml overwrites from 13 bytes before the end and extends the file as far as
                ' it runs.
                sw3.Seek(-13, SeekOrigin.End)

                With sw3
                    .Write(xml)
                End With
                CitiesXL.Close()
                CitiesXL.Dispose()



                Dim Stringstream As FileStream
                Stringstream = New FileStream(target & "\cities.cxl", FileMode.Open, FileAccess.Write)
                Stringstream.Seek(0, SeekOrigin.End)
                Dim sr As StreamWriter
                sr = New StreamWriter(Stringstream)

                ' Appended at the new end of the file, right after the xml.
                sr.Write(ControlChars.NewLine & "</luatable>" & ControlChars.NewLine)

                sr.Flush()
                sr.Close()
                sr = Nothing
                Stringstream = Nothing
                s.Close()
                s.Dispose()


            Catch ex As FileNotFoundException
                Throw
            Catch ex As Exception
                Throw
            Finally
                ' Runs on every exit from the Try, including the GoTo jumps and the rethrown
                ' exceptions, which both handlers above pass on unchanged.
                s.Close()
            End Try


            If My.Forms.PakUnpak.langue = "French" Then My.Forms.PakUnpak.Status.Text = "Prêt !"
            If My.Forms.PakUnpak.langue = "English" Then My.Forms.PakUnpak.Status.Text = "Ready !"
            My.Forms.PakUnpak.ProgressBar.Value = 0
            My.Forms.PakUnpak.Refresh()

            ' The completion message is suppressed while the UnpakFullGame form is visible.
            If My.Forms.UnpakFullGame.Visible = True Then
            Else
                If My.Forms.PakUnpak.langue = "French" Then MsgBox("Ville importée", , "Job Terminé")
                If My.Forms.PakUnpak.langue = "English" Then MsgBox("City imported", , "Job done")
            End If
' Target of every early exit; jumping here skips the status reset and the messages above.
outcitiesxl:
    End Function

End Class
