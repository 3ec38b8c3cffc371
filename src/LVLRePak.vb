Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
''' <summary>
''' Packs one level file into an archive: a 48-byte header slot, the zlib-compressed file, an
''' RC4-encrypted table with one entry, and last the header written over the slot.
''' </summary>
Public Class LVLRePak
    ''' <summary>
    ''' zlib compress returns 0 on success; destLen goes in as the buffer capacity and comes back as
    ''' the compressed length.
    ''' </summary>
    Friend Declare Function CompressByteArray Lib "zlib1.DLL" Alias "compress" (ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    'compress () Dest = zlib1.DLL, Destlen = cf ZLib.CompressBound (), SRC = Databytes, Srclen = Data.Length
    'ref: http://www.vbforums.com/showthread.php?102273-Byte-array-compression-using-zlib-wrapper

    Public Shared Function RC4EnDeCrypt(ByVal plaintxt As Byte(), ByVal password As Byte()) As Byte()
        Dim cypherenc As Byte() = New Byte(plaintxt.Length) {}
        Dim i, j, t, cypher As Integer
        ' Only indices 0 to 255 are reached, since every index is taken Mod 256.
        Dim sbox As Integer() = New Integer(256) {}
        i = 0 : j = 0
        RC4Initialize(password, sbox)
        ' RC4 keystream XORed over the caller's array, which is overwritten and returned; running
        ' it again with the same key restores the input.
        For n As Integer = 0 To plaintxt.Length - 1
            i = (i + 1) Mod 256
            j = (j + sbox(i)) Mod 256
            t = sbox(i)
            sbox(i) = sbox(j)
            sbox(j) = t
            cypher = sbox((sbox(i) + sbox(j)) Mod 256)
            plaintxt(n) = plaintxt(n) Xor Convert.ToByte(cypher)
        Next
        Return plaintxt
    End Function

    ''' <summary>
    ''' RC4 key schedule. Key bytes repeat cyclically: with 16 bytes, i = 20 uses key(4). An empty
    ''' key makes i Mod keyL divide by zero.
    ''' </summary>
    Protected Shared Sub RC4Initialize(ByVal key As Byte(), ByRef sbox As Integer())
        Dim keyL As Integer = key.Length
        Dim i, j As Integer
        For i = 0 To 255
            sbox(i) = i
        Next
        j = 0
        For i = 0 To 255
            j = (j + sbox(i) + key(i Mod keyL)) Mod 256
            Dim t As Integer = sbox(i)
            sbox(i) = sbox(j)
            sbox(j) = t
        Next
    End Sub

    ''' <summary>
    ''' Returns the compressed length, or -1 if zlib fails, in which case Data is left as it was.
    ''' </summary>
    Function CompressBytes(ByRef Data() As Byte, Optional ByRef TempBuffer() As Byte = Nothing) As Integer

        'compresses the bytes in byte array Data() with zlib
        'Data() may be of any length.
        'without TempBuffer() the compressed bytes replace Data(), otherwise they are left in TempBuffer().

        Dim DataLen As Long, Success As Integer
        Dim KeepTempBuf As Boolean
        Dim BufLen As Integer

        DataLen = UBound(Data) + 1

        KeepTempBuf = (TempBuffer IsNot Nothing)

        'Set buffer space of the destination buffer
        BufLen = UBound(Data) + 1
        ' Worst-case room for zlib output: 1000 input bytes give 1000 + 10 + 12 = 1022.
        BufLen = CInt(BufLen + (BufLen * 0.01) + 12)
        ReDim TempBuffer(BufLen)

        ' BufLen is passed ByRef and holds the real compressed length after success.
        Success = CompressByteArray(TempBuffer, BufLen, Data, UBound(Data) + 1)

        If Success = 0 Then 'successful

            'shrink buffers
            If KeepTempBuf = True Then
                ReDim Preserve TempBuffer(BufLen - 1)
            Else
                ReDim Data(BufLen - 1)
                Array.Copy(TempBuffer, Data, BufLen)
                TempBuffer = Nothing
            End If

            Return BufLen

        Else 'fail

            Return -1

        End If

    End Function

    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Return encoding.GetBytes(str)
    End Function

    Function Pak(ByVal source As String, ByVal target As String, ByVal version As Integer, ByVal built As Integer) As Byte

        ''DEFINITION DE VARIABLE
        Dim cnt1 As Integer
        cnt1 = 1

        Dim ft As New ArrayList
        Dim totaldata As Integer

        ''COLLECTE DU FICHIER
        ft.Add(source)

        Dim stp As New ArrayList
        stp.Add(FileLen(source))

        'Total File FT.DAT
        Dim Tph(ft.Count - 1) As String
        Dim NameLength(ft.Count - 1) As Integer
        Dim ZSize(ft.Count - 1) As Integer
        Dim Pos(ft.Count - 1) As Integer

        'Nom du fichier dans la table
        Tph(0) = CStr(System.IO.Path.PathSeparator)
        Dim LastSeparator As Integer
        ' Index of the last separator, 0 when there is none, so Right keeps only the file name.
        LastSeparator = InStrRev(CStr(ft.Item(0)), IO.Path.DirectorySeparatorChar, -1, CompareMethod.Binary)
        Tph(0) = Right(CStr(ft.Item(0)), Len(ft.Item(0)) - LastSeparator)
        ' Counts the zero byte written after the name; "city.lvl" gives 9.
        NameLength(0) = Len(Tph(0)) + 1

        'HEADER CREATION
        ''***************************
        Dim rf As FileStream
        Dim buffer() As Byte
        Dim ArchiveStream As FileStream
        Dim W As BinaryWriter
        Dim WH As BinaryWriter
        Dim bufferFT() As Byte

        'Definition Type
        ArchiveStream = New FileStream(target, FileMode.Create, FileAccess.Write)
        W = New BinaryWriter(ArchiveStream)
        ' Data starts at 48; the header written at the end fills bytes 0 to 39 only.
        W.Seek(48, SeekOrigin.Begin) 'On laisse la place pour ecrire l'entête HEADER + Lettre Verif + HASH SHA1"
        totaldata = 48
        Pos(0) = 48 'Pour le premier occurence

        'Ecriture des datas
        rf = New FileStream(CStr(ft.Item(0)), FileMode.Open, FileAccess.Read) ' On ouvre le fichier pour la lecture
        buffer = New Byte(CInt(stp(0) - 1)) {}
        rf.Seek(0, SeekOrigin.Begin) ' On se positionne au début du fichier
        rf.Read(buffer, 0, CInt(stp(0)))
        ' The result is not checked; if compression fails, buffer keeps the raw bytes and ZSize(0)
        ' gets the raw length.
        Call CompressBytes(buffer)

        'Taille fichier compressé
        ZSize(0) = buffer.Length
        W.Write(buffer)
        rf.Close()
        rf.Dispose()

        PakUnpak.Status.Text = "RePak "
        Application.DoEvents()

        ''********************************************

        Dim TableStream As System.IO.FileStream
        ' Temporary table file in the current directory, read back below and deleted after the
        ' header is written.
        TableStream = New FileStream("FT.dat", FileMode.Create, FileAccess.Write) '
        WH = New BinaryWriter(TableStream)
        WH.Seek(0, SeekOrigin.Begin) 'On commence à ±0 de l'entête HEADER
        Dim OriginalSize As Integer

        OriginalSize = stp(0)
        bufferFT = StrToByteArray(Tph(0))
        Dim Unknown02 As Byte = 1
        Dim Zero As Byte = 0
        Dim SHA1Provider As New System.Security.Cryptography.SHA1CryptoServiceProvider()
        ' This is one implementation of the abstract class SHA1.
        Dim FS As System.IO.FileStream = System.IO.File.Open(ft(0), FileMode.Open, FileAccess.Read, FileShare.Read)
        FS.Position = 0
        ' Hash of the uncompressed source file, stored in the table entry.
        Dim hash() As Byte = SHA1Provider.ComputeHash(FS)
        FS.Close()
        FS.Dispose()
        ''***************************
        With WH 'On Crée la table
            ' Entry layout: compressed size, original size, offset, 20-byte hash, four flag bytes,
            ' name length, name bytes, zero. That is 41 bytes plus the name.
            .Write(ZSize(0)) 'ZSize
            .Write(OriginalSize) 'Size
            .Write(Pos(0)) 'POS
            'ECRITURE SHA
            .Write(hash) '20 OCTETS
            .Write(Zero) '1 octet
            .Write(Unknown02) '1 octet
            .Write(Zero) '1 octet
            .Write(Zero) '1 octet
            .Write(NameLength(0)) '4 octets
            .Write(bufferFT) 'FileName
            .Write(Zero) '1 octet (Zero)
        End With
        Application.DoEvents()
        WH.Close()
        TableStream.Close()
        TableStream.Dispose()

        Dim Table() As Byte 'ref : http://www.vbforums.com/showthread.php?205250-VB-RC4-String-Encryption-Decryption
        Table = My.Computer.FileSystem.ReadAllBytes("FT.dat")

        Dim Key2() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        ' Encrypts in place, so the return value is not needed.
        RC4EnDeCrypt(Table, Key2)

        Dim TableOffset As Integer = 0
        ' W must be closed first so its buffered data reaches disk and FileLen gives the table
        ' offset.
        W.Close()
        TableOffset = FileLen(target)

        ' Here the table section is appended
        Dim AppendStream As System.IO.FileStream
        AppendStream = New FileStream(target, FileMode.Open, FileAccess.Write)
        Dim W2 As BinaryWriter
        W2 = New BinaryWriter(AppendStream)
        W2.Seek(0, SeekOrigin.End)
        W2.Write(Table)
        W2.Close()

        ' Focus section header pour écrire !
        'Ref : http://www.snippetscenter.com/FileOperations/Create-SHA1-Checksum-in-VB-net-handgefertigte-SHA1-Prf.html

        ' Verbose calculating of SHA1 of FileTable
        Dim SHA1Provider2 As New System.Security.Cryptography.SHA1CryptoServiceProvider()
        ' This is one implementation of the abstract class SHA1.
        Dim FSA As System.IO.FileStream = System.IO.File.Open(target, FileMode.Open)
        ' Hash covers everything after the header slot, compressed data and encrypted table, so it
        ' must run after the table is appended.
        FSA.Position = 48
        Dim hash2() As Byte = SHA1Provider2.ComputeHash(FSA)
        FSA.Close()
        FSA.Dispose()

        Dim TargetWrite As System.IO.FileStream
        TargetWrite = New FileStream(target, FileMode.Open, FileAccess.Write)
        W2 = New BinaryWriter(TargetWrite)
        ' Header goes last because it holds the hash and table offset computed above.
        W2.Seek(0, SeekOrigin.Begin)


        Dim Signature As Byte() = StrToByteArray("MCPK")

        With W2

            '0 a 3 -> MCPK Bin Value
            .Write(Signature) ' 4 Octets

            '4 a 7  -> Version
            .Write(version) ' 4 Octets

            '8 a 11  -> Build
            .Write(built) ' 4 Octets

            '12 a 31 -> HASH SHA1
            .Write(hash2) '20 Octets

            '32 a 35 -> Position de la table
            .Write(TableOffset) ' 4 Octets

            '36 a 39 -> FT Comptabilité
            ' One table entry.
            .Write(cnt1) '4 Octets

        End With
        W2.Close()

        ' CLOSE ALL
        ArchiveStream.Close()
        ArchiveStream.Dispose()
        FileSystem.Kill("FT.dat")
        ' END OF CLOSE
        ''***************************

        ''********************************************
        If PakUnpak.langue = "French" Then
            MsgBox("Le fichier LVL a été créé.", MsgBoxStyle.OkOnly, "Job Terminé")
        End If
        If PakUnpak.langue = "English" Then
            MsgBox("LVL file is created.", MsgBoxStyle.OkOnly, "Job done")
        End If
        Return Nothing
    End Function
End Class
