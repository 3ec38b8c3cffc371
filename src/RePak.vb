Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
''' <summary>
''' Packs every file under a folder, recursively, into one archive with the same layout: 48-byte
''' header slot, compressed files back to back, encrypted table, then the header.
''' </summary>
Public Class RePak
    ''' <summary>
    ''' zlib compress: 0 means success; destLen is capacity on entry and compressed length on
    ''' return.
    ''' </summary>
    Friend Declare Function CompressByteArray Lib "zlib1.DLL" Alias "compress" (ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    'compress () Dest = zlib1.DLL, Destlen = cf ZLib.CompressBound (), SRC = Databytes, Srclen = Data.Length
    'ref: http://www.vbforums.com/showthread.php?102273-Byte-array-compression-using-zlib-wrapper

    Public Shared Function RC4EnDeCrypt(ByVal plaintxt As Byte(), ByVal password As Byte()) As Byte()
        Dim cypherenc As Byte() = New Byte(plaintxt.Length) {}
        Dim i, j, t, cypher As Integer
        ' Only indices 0 to 255 are reached because all index arithmetic is Mod 256.
        Dim sbox As Integer() = New Integer(256) {}
        i = 0 : j = 0
        RC4Initialize(password, sbox)
        ' RC4 keystream XORed over the array in place; running it twice with the same key restores
        ' the input.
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
    ''' RC4 key schedule; key bytes are reused cyclically, and an empty key makes i Mod keyL divide
    ''' by zero.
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
    ''' Returns the compressed length or -1; on failure Data is unchanged.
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
        ' Worst-case zlib bound: 500 bytes give 500 + 5 + 12 = 517.
        BufLen = CInt(BufLen + (BufLen * 0.01) + 12)
        ReDim TempBuffer(BufLen)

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
        Dim ft As New ArrayList
        Dim totaldata As Integer
        Dim stp As New ArrayList

        ''COLLECTE DU FICHIER
        For Each entry As String In My.Computer.FileSystem.GetFiles(source, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
            ' Late-bound; length comes back as Long.
            Dim info As Object = My.Computer.FileSystem.GetFileInfo(entry)
            ft.Add(info.fullname)

            stp.Add(info.length)
            If PakUnpak.langue = "French" Then
                PakUnpak.Status.Text = "Collecte des fichiers : " & info.fullname
            End If
            If PakUnpak.langue = "English" Then
                PakUnpak.Status.Text = "Collecting files : " & info.fullname
            End If
            Application.DoEvents()
        Next

        'Total File FT.DAT
        Dim Tph(ft.Count - 1) As String
        Dim Pos(ft.Count - 1) As Integer
        Dim Size(ft.Count - 1) As Integer
        Dim NameLength(ft.Count - 1) As Integer

        ''REORGANISATION DE L'ORDRE DES FICHIERS :(
        Dim totalint As Integer
        totalint = ft.Count
        Dim progress As Integer
        Dim i3 As Integer = 0

        'Test sur Ordinateur Rapide :
        For i3 = 0 To totalint - 1 Step 1
            Tph(i3) = CStr(System.IO.Path.PathSeparator)
            Dim DataStart As Integer

            ' Position of the last "data" and separator, minus one so Right keeps "data\" itself. For
            ' "C:\mod\data\city\a.xml" it is 8 - 1 = 7, giving "data\city\a.xml". When absent, -1
            ' makes Right keep the whole path.
            DataStart = InStrRev(CStr(ft.Item(i3)), "data" & IO.Path.DirectorySeparatorChar, -1, CompareMethod.Binary) - 1
            Tph(i3) = Right(CStr(ft.Item(i3)), Len(ft.Item(i3)) - DataStart)
            ' Table names use forward slashes.
            Tph(i3) = Replace(Tph(i3), "\", "/")
            ' The name length counts its zero byte; compressed sizes go in Size.
            NameLength(i3) = Len(Tph(i3)) + 1
            ' Stays between 0 and 99 inside the loop; three files give 0, 33, 67.
            progress = CInt(i3 / totalint * 100)
            PakUnpak.ProgressBar.Value = progress
            If PakUnpak.langue = "French" Then
                PakUnpak.Status.Text = "Réorganisation fichiers (" & i3 + 1 & " / " & totalint & ") : " & Tph(i3)
            End If
            If PakUnpak.langue = "English" Then
                PakUnpak.Status.Text = "Reorganization of files (" & i3 + 1 & " / " & totalint & ") : " & Tph(i3)
            End If

            Application.DoEvents()
        Next

        'HEADER CREATION
        ''***************************
        Dim i As Integer
        Dim rf As FileStream
        Dim buffer() As Byte
        Dim ArchiveStream As FileStream
        Dim W As BinaryWriter
        Dim WH As BinaryWriter
        Dim bufferFT() As Byte

        'Definition Type
        ArchiveStream = New FileStream(target, FileMode.Create, FileAccess.Write)
        W = New BinaryWriter(ArchiveStream)
        W.Seek(48, SeekOrigin.Begin) 'On laisse la place pour ecrire l'entête HEADER + Lettre Verif + HASH SHA1"
        totaldata = 48
        ' With no files the arrays are empty, and the archive holds no entry.
        If totalint > 0 Then Pos(0) = 48 'Pour le premier occurence

        'Ecriture des datas
        ' A source that fails to open or read closes the archive and itself before the error
        ' goes on.
        Try
            For i = 0 To totalint - 1 Step 1
                rf = New FileStream(CStr(ft.Item(i)), FileMode.Open, FileAccess.Read) ' On ouvre le fichier pour la lecture
                buffer = New Byte(CInt(stp(i) - 1)) {}
                rf.Seek(0, SeekOrigin.Begin) ' On se positionne au début du fichier
                rf.Read(buffer, 0, CInt(stp(i)))
                ' Result unchecked; a failed compression leaves raw bytes that are written as they
                ' are.
                Call CompressBytes(buffer)

                'Taille fichier compressé
                Size(i) = buffer.Length
                W.Write(buffer)

                ' Offsets are a running sum: sizes 100 and 250 give 48, 148, 398. The guard keeps
                ' Pos(i + 1) inside the array on the last file.
                If i < totalint - 1 Then
                    totaldata = totaldata + Size(i)
                    Pos(i + 1) = totaldata
                End If
                rf.Close()
                rf.Dispose()
                progress = CInt(i / totalint * 100)
                PakUnpak.ProgressBar.Value = progress
                PakUnpak.Status.Text = "RePak (" & i + 1 & " / " & totalint & ") : " & Tph(i)

                Application.DoEvents()

            Next
        Catch
            W.Close()
            If rf IsNot Nothing Then rf.Close()
            Throw
        End Try

        Dim TableStream As System.IO.FileStream
        ' Temporary table file in the current directory, deleted at the end.
        TableStream = New FileStream("FT.dat", FileMode.Create, FileAccess.Write) '
        WH = New BinaryWriter(TableStream)
        WH.Seek(0, SeekOrigin.Begin) 'On commence à ±0 de l'entête HEADER
        Dim OriginalSize As Integer

        For i3 = 0 To totalint - 1 Step 1
            OriginalSize = stp(i3)
            bufferFT = StrToByteArray(Tph(i3))
            Dim Unknown02 As Byte = 1
            Dim Zero As Byte = 0
            Dim SHA1Provider As New System.Security.Cryptography.SHA1CryptoServiceProvider()
            ' This is one implementation of the abstract class SHA1.
            Dim FS As System.IO.FileStream = System.IO.File.Open(ft(i3), FileMode.Open, FileAccess.Read, FileShare.Read)
            FS.Position = 0
            ' SHA1 of each uncompressed source file.
            Dim hash() As Byte = SHA1Provider.ComputeHash(FS)
            FS.Close()
            FS.Dispose()
            ''***************************
            With WH 'On Crée la table
                ' Each entry is 41 bytes plus the name: compressed size, original size, offset,
                ' hash, four flag bytes, name length, name, zero.
                .Write(Size(i3)) 'ZSize
                .Write(OriginalSize) 'Size
                .Write(Pos(i3)) 'POS
                'ECRITURE SHA
                .Write(hash) '20 OCTETS
                .Write(Zero) '1 octet
                .Write(Unknown02) '1 octet
                .Write(Zero) '1 octet
                .Write(Zero) '1 octet
                .Write(NameLength(i3)) '4 octets
                .Write(bufferFT) 'FileName
                .Write(Zero) '1 octet (Zero)
            End With
            Application.DoEvents()
        Next

        WH.Close()
        TableStream.Close()
        TableStream.Dispose()

        Dim Table() As Byte 'ref : http://www.vbforums.com/showthread.php?205250-VB-RC4-String-Encryption-Decryption
        Table = My.Computer.FileSystem.ReadAllBytes("FT.dat")

        Dim Key2() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        ' Encrypted in place; Table now holds the encrypted table.
        RC4EnDeCrypt(Table, Key2)

        Dim TableOffset As Integer = 0
        ' Closing W flushes the data so FileLen returns the table offset.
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
        ' Hash starts after the 48-byte slot and runs to the end, so it must follow appending the
        ' table.
        FSA.Position = 48
        Dim hash2() As Byte = SHA1Provider2.ComputeHash(FSA)
        FSA.Close()
        FSA.Dispose()

        Dim TargetWrite As System.IO.FileStream
        TargetWrite = New FileStream(target, FileMode.Open, FileAccess.Write)
        W2 = New BinaryWriter(TargetWrite)
        ' Header is written last since it needs the hash and table offset.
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
            ' Entry count equals the number of files found.
            .Write(totalint) '4 Octets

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
            MsgBox("Le fichier PATCH a été créé.", MsgBoxStyle.OkOnly, "Job Terminé")
        End If
        If PakUnpak.langue = "English" Then
            MsgBox("PATCH file is created.", MsgBoxStyle.OkOnly, "Job done")
        End If
        Return Nothing
    End Function
End Class
