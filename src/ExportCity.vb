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
Imports System.Windows.Forms.MessageBox
Imports System.Runtime.InteropServices

''' <summary>
''' Packs one file into an "MCPK" pak: the file's zlib-compressed bytes start at offset 48, an
''' RC4-encrypted file-table entry describing them is appended after, and a header carrying a SHA-1
''' of everything past offset 48 is written last. VilleImport.UnPak reads this same layout back.
''' </summary>
Public Class ExportCity

    ''' <summary>
    ''' zlib's compress: destLen goes in as the capacity of dest and comes back as the count of
    ''' compressed bytes written; 0 means success, any other value is a zlib error code.
    ''' </summary>
    <DllImport("zlib1.DLL", EntryPoint:="compress", SetLastError:=False)> _
    Friend Shared Function CompressByteArray(ByVal dest As Byte(), ByRef destLen As Int32, _
    ByVal src As Byte(), _
    ByVal srcLen As Int32) As Int32
    End Function

    ''' <summary>
    ''' RC4 keystream XOR done in place: each byte of plaintxt is overwritten and that same array is
    ''' returned, so callers may ignore the return value. XOR is its own inverse, so the same call
    ''' with the same key also decrypts.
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
    ''' Key schedule: sbox starts as the identity 0..255 and then takes 256 swaps whose positions
    ''' depend on the key, cycling through the key bytes with a Mod keylength.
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
    ''' Compresses Data with zlib and returns the compressed length, or -1 when zlib returns a
    ''' nonzero status. Without a TempBuffer the compressed bytes replace Data itself through ByRef;
    ''' with one, Data is untouched and TempBuffer ends up holding exactly the compressed bytes.
    ''' </summary>
    Function CompressBytes(ByRef Data() As Byte, _
                Optional ByRef TempBuffer() As Byte = Nothing) As Integer
        Dim BytesNeeded As Long

        Dim BytesNeededLng As Int32
        Dim Result As Integer
        Dim HasTempBuffer As Boolean

        BytesNeeded = UBound(Data) + 1

        If TempBuffer Is Nothing Then
            HasTempBuffer = False
        Else
            HasTempBuffer = True
        End If


        'Make temp buffer bigger as ZLIB api sometimes asks for more
        BytesNeededLng = UBound(Data) + 1
        ' Room for the input plus 1% plus 12 bytes, since data that does not compress comes out
        ' larger than it went in. Example: 1000 input bytes give 1000 + 10 + 12 = 1022, and the
        ' ReDim below makes 1023 elements.
        BytesNeededLng = CType(BytesNeededLng + (BytesNeededLng * 0.01) + 12, Integer)

        ReDim TempBuffer(BytesNeededLng)

        ' On return BytesNeededLng holds the real compressed length, which both trims below rely
        ' on.
        Result = ExportCity.CompressByteArray(TempBuffer, BytesNeededLng, Data, UBound(Data) + 1)


        If Result = 0 Then
            If HasTempBuffer Then

                ReDim Preserve TempBuffer(0 To BytesNeededLng - 1)
            Else

                ReDim Data(0 To BytesNeededLng - 1)
                System.Array.Copy(TempBuffer, Data, BytesNeededLng)
                TempBuffer = Nothing
            End If
            Return BytesNeededLng


        Else
            Return -1

        End If


    End Function


    ''' <summary>
    ''' Encoding.Default is the platform default encoding; VilleImport decodes names with the same
    ''' encoding, so names round-trip only when both sides share that default.
    ''' </summary>
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Writes source into target as a one-entry pak stamped with version and built, and with
    ''' ModExport also writes a mods list beside target. The order matters: the header hash covers
    ''' the compressed data and the encrypted table, so the header is written only after both are in
    ''' the file.
    ''' </summary>
    Public Function Pak(ByVal source As String, ByVal target As String, ByVal version As Integer, _
                        ByVal built As Integer, ByVal ModExport As Boolean) As Byte

        Dim StartFilePos() As Integer
        Dim FileTotalLen() As Integer
        Dim streamread As FileStream
        Dim FileBin() As Byte
        Dim FileList As ArrayList
        Dim FileCount As Integer
        Dim FileExportList As ArrayList
        Dim streamMap As FileStream
        Dim bwMap, TOCBW, bw As BinaryWriter
        Dim bwft As BinaryWriter
        Dim StampBin() As Byte
        Dim FileTableBin() As Byte
        Dim FileName() As Byte
        Dim streamtoc, streammaps, streamft As FileStream
        Dim namelist() As String
        Dim listelen() As Integer
        Dim pathlen As Integer
        Dim shaMap, shaMaps As SHA1CryptoServiceProvider
        Dim currentSourceFileIn As FileStream
        Dim posstamp As Integer
        Dim tmpList As ArrayList
        Dim streamread2 As FileStream
        Dim tempFileName, AppPath As String
        Dim outPut As StreamWriter


        ' Collects the top-level file names in the Cityexport form's paks folder, leaves out those
        ' starting with any of the listed prefixes, and writes the rest with a French and English
        ' note to a text file in target's folder.
        If ModExport = True Then
            tmpList = New ArrayList
            For Each item As String In My.Computer.FileSystem.GetFiles(My.Forms.Cityexport.PaksFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

                tempFileName = My.Computer.FileSystem.GetFileInfo(item).Name
                If Left(tempFileName, 4) <> "all_" Then
                    If Left(tempFileName, 4) <> "l10n" Then
                        If Left(tempFileName, 5) <> "land_" Then
                            If Left(tempFileName, 5) <> "LAND_" Then
                                If Left(tempFileName, 6) <> "master" Then
                                    tmpList.Add(tempFileName)
                                End If
                            End If
                        End If
                    End If
                End If

            Next item

            AppPath = My.Computer.FileSystem.GetParentPath(target)
            outPut = IO.File.CreateText(AppPath & "\Liste des mods - Mods list.txt")
            outPut.WriteLine("Liste des mods - Mods list")
            outPut.WriteLine("--------------------------")
            outPut.WriteLine("")
            outPut.WriteLine("")
            For Each item As String In tmpList

                outPut.WriteLine(item)

            Next item
            outPut.WriteLine("")
            outPut.WriteLine("")
            outPut.WriteLine("Lisez ceci SVP :")
            outPut.WriteLine("----------------")
            outPut.WriteLine("")
            outPut.WriteLine("Si vous publiez votre ville en ligne, il est utile de publier cette liste car certains mods utilisés dans votre ville seront requis pour l'ouvrir sur une autre machine.")
            outPut.WriteLine("")
            outPut.WriteLine("")
            outPut.WriteLine("Read please :")
            outPut.WriteLine("-------------")
            outPut.WriteLine("")
            outPut.WriteLine("If you want to share your city online don't forget to share this list too because some mods used in your city are required to open it on another computer.")
            outPut.Close()
            outPut.Dispose()

        End If



        FileList = New ArrayList
        FileExportList = New ArrayList
        namelist = Nothing
        listelen = Nothing

        ' Only one file is packed; this count goes into the header at offset 36 and tells the
        ' importer how many table entries to read.
        FileCount = 1

        FileList.Add(source)
        FileExportList.Add(FileLen(source))

        ReDim namelist(FileList.Count - 1)
        ReDim listelen(FileList.Count - 1)
        ReDim StartFilePos(FileList.Count - 1)
        ReDim FileTotalLen(FileList.Count - 1)

        namelist(0) = System.IO.Path.PathSeparator
        pathlen = InStrRev(FileList(0), "\")
        ' Keeps the text after the last backslash: "C:\a\b.sav" has it at position 5, so Right
        ' takes 10 - 5 = 5 characters, "b.sav". With no backslash InStrRev gives 0 and the whole
        ' string is kept.
        namelist(0) = Right(FileList(0), Len(FileList(0)) - pathlen)
        ' The stored length counts one extra byte for the zero written after the name.
        listelen(0) = Len(namelist(0)) + 1

        streamtoc = New FileStream(target, FileMode.Create, FileAccess.Write)
        TOCBW = New BinaryWriter(streamtoc)
        TOCBW.Seek(48, SeekOrigin.Begin)

        StartFilePos(0) = 48

        streamread = New FileStream(CStr(FileList(0)), FileMode.Open, FileAccess.Read)
        ReDim FileBin(FileExportList(0) - 1)
        streamread.Seek(0, SeekOrigin.Begin)
        streamread.Read(FileBin, 0, CInt(FileExportList(0)))

        ' Compress and write source file
        '-------------------------------

        Me.CompressBytes(FileBin, Nothing)


        FileTotalLen(0) = FileBin.Length
        With TOCBW
            .Write(FileBin)
        End With

        streamread.Close()
        streamread.Dispose()


        '--------------------------------------------------
        'File table
        '--------------------------------------------------
        My.Forms.PakUnpak.Status.Text = "RePak "
        System.Windows.Forms.Application.DoEvents()

        ' A relative path, so FT.dat is created in the current directory; Kill removes it at the
        ' end.
        streamft = New FileStream("FT.dat", FileMode.Create, FileAccess.Write)
        bwft = New BinaryWriter(streamft)
        bwft.Seek(0, SeekOrigin.Begin)

        Dim OriginalLength As Integer = FileExportList(0)

        FileName = StrToByteArray(namelist(0))

        Dim Zero As Byte = 0
        Dim Unknown02 As Byte = 1

        shaMap = New SHA1CryptoServiceProvider()
        currentSourceFileIn = System.IO.File.Open(FileList(0), FileMode.Open, FileAccess.Read, FileShare.Read)
        currentSourceFileIn.Position = 0

        ' The entry hash is taken over the uncompressed source file, read again from disk.
        StampBin = shaMap.ComputeHash(currentSourceFileIn)

        currentSourceFileIn.Close()
        currentSourceFileIn.Dispose()

        With bwft

            ' Entry layout: compressed size, original size and data offset (4 bytes each), the
            ' 20-byte SHA-1, flag bytes 0,1,0,0, the name length at offset 36, the name and a
            ' closing zero. For "b.sav" that is 40 + 5 + 1 = 46 bytes.
            .Write(FileTotalLen(0))        'compressed length - offset 0
            .Write(OriginalLength)         'uncompressed length  - offset 4
            .Write(StartFilePos(0))        'offset into pak file - offset 8
            .Write(StampBin)
            .Write(Zero)
            .Write(Unknown02)
            .Write(Zero)
            .Write(Zero)
            .Write(listelen(0))            'filename length - offset 36
            .Write(FileName)

            .Write(Zero)

        End With

        System.Windows.Forms.Application.DoEvents()

        bwft.Close()
        streamft.Close()
        streamft.Dispose()


        '--------------------------------------------------
        'Encrypt file table section
        '--------------------------------------------------

        FileTableBin = My.Computer.FileSystem.ReadAllBytes("FT.dat")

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


        ' Encrypts FileTableBin in place, so the return value is not needed.
        RC4EnDeCrypt(FileTableBin, RC4Key)


        ' Closing the writer flushes the data section, so FileLen below sees its full length.
        TOCBW.Close()


        ' The length before appending is where the table starts; it goes into the header so the
        ' importer can find the table.
        posstamp = CInt(FileLen(target))

        streammaps = New FileStream(target, FileMode.Open, FileAccess.Write)
        bwMap = New BinaryWriter(streammaps)
        bwMap.Seek(0, SeekOrigin.End)

        With bwMap

            .Write(FileTableBin)

        End With

        bwMap.Close()

        shaMaps = New SHA1CryptoServiceProvider()
        streamread2 = System.IO.File.Open(target, FileMode.Open)
        ' Hashes from offset 48 to the end, that is the compressed data plus the encrypted table;
        ' the header is excluded so writing the hash into it does not change what was hashed.
        streamread2.Position = 48
        StampBin = shaMaps.ComputeHash(streamread2)

        streamread2.Close()
        streamread2.Dispose()

        streamMap = New FileStream(target, FileMode.Open, FileAccess.Write)
        bw = New BinaryWriter(streamMap)
        ' Header: "MCPK", version, built, the 20-byte SHA-1, the table offset at 32 and the file
        ' count at 36, which fills 40 of the 48 reserved bytes.
        bw.Seek(0, SeekOrigin.Begin)

        Dim value As String = "MCPK"
        FileName = StrToByteArray(value)

        With bw

            .Write(FileName)
            .Write(version)
            .Write(built)
            .Write(StampBin)
            .Write(posstamp)
            .Write(FileCount)

        End With

        bw.Close()
        streamtoc.Close()
        streamtoc.Dispose()

        Kill("FT.dat")

        If My.Forms.PakUnpak.langue = "French" Then MsgBox("Le fichier CXLsav a été créé.", , "Job Terminé")
        If My.Forms.PakUnpak.langue = "English" Then MsgBox("CXLsav file is created.", , "Job done")

    End Function

End Class
