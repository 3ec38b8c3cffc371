Imports System.IO
Imports System.Runtime.InteropServices
Public Class Unpak

    Private Const Z_OK As Integer = 0
    Private Const Z_DATA_ERROR As Integer = -3
    Private Const Z_MEM_ERROR As Integer = -4
    Private Const Z_BUF_ERROR As Integer = -5

    <DllImport("zlib1.DLL", EntryPoint:="uncompress")> _
    Friend Shared Function UncompressByteArray(ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    End Function

    <DllImport("zlib1.dll", EntryPoint:="compress", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)> Private Shared Function compress(ByVal dest As Byte, ByVal destLen As IntPtr, ByVal src As IntPtr, ByVal srcLen As Long) As Long
    End Function
    <DllImport("zlib1.dll", EntryPoint:="uncompress", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)> Private Shared Function uncompress(ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    End Function

    ' la fonction de cryptage est similaire à la fonction de décryptage
    Shared Function RC4EnDeCrypt(ByVal plaintxt As Byte(), ByVal password As Byte()) As Byte()
        ' La clef est utilisée comme graine. Le cryptogramme est obtenu en
        ' opérant un xor entre le clair et un flux généré à partir de la graine.
        Dim CipherTxt(plaintxt.Length) As Byte
        ' Déclarer les variables de la fonction RC4 
        Dim Counter As Integer
        Dim j As Integer
        Dim RC4number As Integer
        Dim i As Integer
        Dim t As Integer
        Dim k As Integer
        Dim SBox(256) As Integer
        Counter = 0
        j = 0
        RC4number = 0
        ' Appeler la Sub Rc4Initalize() qui se charge d'initialiser le tableau Sbox() 
        RC4Initialize(password, SBox)
        ' Etablissement de la liste de chiffres servant à masquer les données
        ' The unique stream of data will come out of this for loop 
        For k = 0 To plaintxt.Length - 1
            Counter = (Counter + 1) Mod 256
            j = (j + SBox(Counter)) Mod 256
            t = SBox(Counter)
            SBox(Counter) = SBox(j)
            SBox(j) = t
            RC4number = SBox((SBox(Counter) + SBox(j)) Mod 256)
            plaintxt(k) = plaintxt(k) Xor Convert.ToByte(RC4number)
        Next k
        ' retourne la donnée cryptée ou décryptée
        Return plaintxt
    End Function

    Protected Shared Sub RC4Initialize(ByVal key As Byte(), ByRef sbox() As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim temp As Integer
        'keyLength is a variable used for speed purposes only. Instead of 
        ' calling key.Length a ton of times in the for loops below, we call
        ' it once, pass it to keyLength and use keyLength instead
        Dim keyLength As Integer = key.Length
        '  Initializes the array by setting each value at specified index to the index value.
        '  index 1 will equal 1, index 2 will equal 2, etc.
        For i = 0 To 256 - 1
            sbox(i) = i
        Next
        ' randomizes the Sbox based on the key. 
        j = 0
        For i = 0 To 256 - 1
            j = (j + sbox(i) + key(i Mod keyLength)) Mod 256
            temp = sbox(i)
            sbox(i) = sbox(j)
            sbox(j) = temp
        Next i
        Return
    End Sub

    Function bytesToString(ByVal bytes As Byte()) As String
        Dim Encoding As System.Text.Encoding = System.Text.Encoding.Default
        Dim Result As String
        Result = Encoding.GetString(bytes)

        Return Result
    End Function
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Return encoding.GetBytes(str)
    End Function
    Function ArrayToOffset(ByVal data As Byte()) As Integer
        ' Décalage Offset (4,3,2,1)
        Dim toffset As Long = data(0)
        Dim taille As Long = data(1)
        Dim taillecomp As Long = data(2)
        Dim apuncompressbyte As Long = data(3)
        Dim pour As String = IIf(apuncompressbyte < 16, "0", "") & Hex(apuncompressbyte) + IIf(taillecomp < 16, "0", "") & Hex(taillecomp) + IIf(taille < 16, "0", "") & Hex(taille) + IIf(toffset < 16, "0", "") & Hex(toffset)
        ' Puis en INT
        Dim reponse As Integer = CLng("&H" & pour)
        Return reponse
    End Function

    Public Function UnPak(ByVal source As String, ByVal target As String) As Byte
        Dim Taille As Integer = FileLen(source)
        Dim fileheaderpak As Byte() = New Byte(3) {}
        ' Lecture En-tête PAK pour vérifier la compatibilité
        Dim UnPakStream As New FileStream(source, FileMode.Open, FileAccess.Read)
        UnPakStream.Read(fileheaderpak, 0, 4)
        Try
            Dim msgerror As String = ""
            For i As Integer = 0 To 3
                msgerror = msgerror & Chr(fileheaderpak(i))
            Next
            If msgerror <> "MCPK" Then
                If PakUnpak.langue = "French" Then
                    MsgBox("Ce fichier n'est pas un fichier Cities XL Pak/Patch", MsgBoxStyle.OkOnly, "Attention !")
                    PakUnpak.Status.Text = "Prêt !"
                End If
                If PakUnpak.langue = "English" Then
                    MsgBox("This file is not a Cities XL Pak/Patch file", MsgBoxStyle.OkOnly, "Warning !")
                    PakUnpak.Status.Text = "Ready !"
                End If
                PakUnpak.ProgressBar.Value = 0
                PakUnpak.Refresh()
                Return Nothing
            Else
                ' 32 - 35 : position de l'index des fichiers
                ' 36 - 39 : nombre de fichiers
                UnPakStream.Seek(32, SeekOrigin.Begin)
                ' 32 - 35 Position de l'index
                Dim positionindex(3) As Byte
                UnPakStream.Read(positionindex, 0, 4)
                ' 36 - 39 Count
                Dim filescount(3) As Byte
                UnPakStream.Read(filescount, 0, 4)

                ' Nombre de fichiers
                Dim nbfichiers As Integer
                ' Position de l'index
                Dim offset As Integer

                ' Décodage du code hexa et migration en décimal

                offset = ArrayToOffset(positionindex)
                nbfichiers = ArrayToOffset(filescount)

                Dim longueurindex As Integer = Taille - offset

                Dim buffcripted(longueurindex - 1) As Byte
                UnPakStream.Seek(offset, SeekOrigin.Begin)

                UnPakStream.Read(buffcripted, 0, longueurindex)

                ' Configuration du mot de passe
                Dim mypassword(15) As Byte
                mypassword(0) = 0
                mypassword(1) = 0
                mypassword(2) = 0
                mypassword(3) = 0
                mypassword(4) = 0
                mypassword(5) = 0
                mypassword(6) = 0
                mypassword(7) = 0
                mypassword(8) = 0
                mypassword(9) = 0
                mypassword(10) = 0
                mypassword(11) = 0
                mypassword(12) = 0
                mypassword(13) = 0
                mypassword(14) = 0
                mypassword(15) = 0

                ' Décryptage des données
                RC4EnDeCrypt(buffcripted, mypassword)

                ' Lecture des données pour le nombre de fichiers contenu
                ' longueur file	(4 bytes)
                ' unpaksize file	(4 bytes)
                ' position file	(4 bytes)
                ' 24 bytes
                ' length filename	(4 bytes)
                ' fix @ (1 byte)
                Dim longueurFile(3) As Byte
                Dim unpaksizeFile(3) As Byte
                Dim positionFile(3) As Byte
                Dim hashflags(23) As Byte
                Dim lengthfilename(3) As Byte

                ' Position pour affichage progresse
                Dim position As Integer = 0
                ' Pointeur vers l'endroit du buffer cripté 
                Dim pointeurbuff As Integer = 0

                ' Longueur fichier (a dézipper)
                Dim longueurfilezip As Integer
                ' Nom du fichier
                Dim nomfichier As String
                ' Taille du fichier décompressé
                Dim sizefile As Integer
                ' Longueur du nom de fichier
                Dim longueurnom As Integer
                ' Position du fichier dans le pak
                Dim offsetfilez As Integer

                For nombrefichier As Integer = 0 To nbfichiers - 1
                    Array.Copy(buffcripted, pointeurbuff, longueurFile, 0, 4)
                    pointeurbuff = pointeurbuff + 4
                    Array.Copy(buffcripted, pointeurbuff, unpaksizeFile, 0, 4)
                    pointeurbuff = pointeurbuff + 4
                    Array.Copy(buffcripted, pointeurbuff, positionFile, 0, 4)
                    pointeurbuff = pointeurbuff + 4
                    Array.Copy(buffcripted, pointeurbuff, hashflags, 0, 24)
                    pointeurbuff = pointeurbuff + 24
                    Array.Copy(buffcripted, pointeurbuff, lengthfilename, 0, 4)
                    pointeurbuff = pointeurbuff + 4
                    longueurfilezip = ArrayToOffset(longueurFile)
                    sizefile = ArrayToOffset(unpaksizeFile)
                    offsetfilez = ArrayToOffset(positionFile)
                    longueurnom = ArrayToOffset(lengthfilename)

                    Dim filenamepack(longueurnom - 1 - 1) As Byte
                    Array.Copy(buffcripted, pointeurbuff, filenamepack, 0, longueurnom - 1)
                    pointeurbuff = pointeurbuff + longueurnom - 1

                    nomfichier = bytesToString(filenamepack)

                    Array.Copy(buffcripted, pointeurbuff, hashflags, 0, 1)

                    pointeurbuff = pointeurbuff + 1

                    UnPakStream.Seek(offsetfilez, SeekOrigin.Begin)
                    Dim fileinput(longueurfilezip - 1) As Byte
                    UnPakStream.Read(fileinput, 0, longueurfilezip)
                    Dim uncompress As Byte() = Nothing
                    Dim lengthuncompress As Integer = sizefile + (sizefile * 0.1) + 12
                    Dim uncompressbytearray As Byte() = New Byte(lengthuncompress) {}

                    ' A name that leads out of the target folder is refused here.
                    Dim entrypath As String = SgbinUnpak.EntryOutputPath(target, nomfichier)
                    If longueurfilezip <> sizefile Then
                        ' Tests des retours d'erreur de l'uncompress
                        Select Case Me.UncompressByteArray(uncompressbytearray, sizefile, fileinput, longueurfilezip)
                            Case Z_MEM_ERROR
                                MsgBox("Insufficient memory", MsgBoxStyle.Exclamation, "Compression Error")
                                Return Nothing
                            Case Z_BUF_ERROR
                                MsgBox("Buffer too small", MsgBoxStyle.Exclamation, "Compression Error")
                                Return Nothing
                            Case Z_DATA_ERROR
                                MsgBox("Input file corrupted", MsgBoxStyle.Exclamation, "Compression Error")
                                Return Nothing
                        End Select

                        ReDim Preserve uncompressbytearray(sizefile - 1)

                        Dim Voldir As String = Path.GetDirectoryName(entrypath)
                        Directory.CreateDirectory(Voldir)
                        Dim fs As FileStream = New FileStream(entrypath, FileMode.Create, FileAccess.Write)
                        Dim bw As BinaryWriter = New BinaryWriter(fs)
                        With bw
                            .Write(uncompressbytearray)
                            bw.Close()
                        End With
                        fs.Close()
                    Else
                        Dim Voldir As String = Path.GetDirectoryName(entrypath)
                        Directory.CreateDirectory(Voldir)
                        Dim fs As FileStream = New FileStream(entrypath, FileMode.Create, FileAccess.Write)
                        Dim bw As BinaryWriter = New BinaryWriter(fs)
                        With bw
                            .Write(fileinput)
                            bw.Close()
                        End With
                        fs.Close()
                    End If

                    ' Affichage pourcentage progression

                    position = (nombrefichier / nbfichiers) * 100
                    PakUnpak.ProgressBar.Value = position
                    PakUnpak.Status.Text = "UnPak (" & nombrefichier + 1 & " / " & nbfichiers & ") : " & nomfichier
                    Application.DoEvents()
                Next

                UnPakStream.Close()
                UnPakStream.Dispose()

            End If

        Catch exf As FileNotFoundException
            Throw
        Catch ex As Exception
            Throw
        Finally
            UnPakStream.Close()
        End Try

        If PakUnpak.langue = "French" Then
            PakUnpak.Status.Text = "Prêt !"
        End If
        If PakUnpak.langue = "English" Then
            PakUnpak.Status.Text = "Ready !"
        End If
        PakUnpak.ProgressBar.Value = 0
        PakUnpak.Refresh()

        If UnpakFullGame.Visible = True Then
            Exit Function
        End If
        If PakUnpak.langue = "French" Then
            MsgBox("Les fichiers sont décompressés", MsgBoxStyle.OkOnly, "Job Terminé")
        End If
        If PakUnpak.langue = "English" Then
            MsgBox("All files are uncompressed", MsgBoxStyle.OkOnly, "Job done")
        End If

    End Function


End Class
