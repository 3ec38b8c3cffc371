<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets an empty work folder and an App.ini beside the program whose language shows no
''' message box; the forms it opened are disposed afterwards, so the next test gets new ones.
''' </summary>
Public MustInherit Class Harness
    Implements IDisposable

    Protected Shared ReadOnly ProgramDir As String = CitiesXL_PakUnpak.My.MyProject.Application.Info.DirectoryPath
    Protected Shared ReadOnly IniFile As String = Path.Combine(ProgramDir, "App.ini")
    Protected ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "pakunpak-" & Guid.NewGuid().ToString("N"))

    Friend ReadOnly Property Forms As CitiesXL_PakUnpak.My.MyProject.MyForms
        Get
            Return CitiesXL_PakUnpak.My.MyProject.Forms
        End Get
    End Property

    Protected Sub New()
        Directory.CreateDirectory(Work)
        WriteIni("[Language]", "Default=Silent")
    End Sub

    Protected Shared Sub WriteIni(ParamArray lines As String())
        File.WriteAllLines(IniFile, lines)
    End Sub

    ''' <summary>Writes a file under the work folder, making its folders.</summary>
    Protected Function Put(relative As String, content As Byte()) As String
        Dim full As String = Path.Combine(Work, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        File.WriteAllBytes(full, content)
        Return full
    End Function

    Protected Shared Function Bytes(content As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(content)
    End Function

    ''' <summary>Reads an archive's header and its decrypted table: the entries' names.</summary>
    Protected Shared Function TableNames(archive As String, ByRef version As Integer, ByRef built As Integer) As List(Of String)
        Dim all As Byte() = File.ReadAllBytes(archive)
        Assert.Equal("MCPK", System.Text.Encoding.ASCII.GetString(all, 0, 4))
        version = BitConverter.ToInt32(all, 4)
        built = BitConverter.ToInt32(all, 8)
        Dim offset As Integer = BitConverter.ToInt32(all, 32)
        Dim table As Byte() = CitiesXL_PakUnpak.Unpak.RC4EnDeCrypt(all.Skip(offset).ToArray(), New Byte(15) {})
        Dim names As New List(Of String)
        Dim at As Integer = 0
        For entry As Integer = 1 To BitConverter.ToInt32(all, 36)
            Dim length As Integer = BitConverter.ToInt32(table, at + 36)
            names.Add(System.Text.Encoding.ASCII.GetString(table, at + 40, length - 1))
            at += 40 + length
        Next
        Return names
    End Function

    ''' <summary>
    ''' An MCPK archive of the named entries, each compressed by the program's packer, or stored as
    ''' it is where that does not make it smaller.
    ''' </summary>
    Protected Shared Function Sgbin(ParamArray entries As Object()) As Byte()
        Dim data As New MemoryStream(), table As New MemoryStream()
        Dim body As New BinaryWriter(data), index As New BinaryWriter(table)
        body.Write(New Byte(47) {})
        For i As Integer = 0 To entries.Length - 1 Step 2
            Dim raw As Byte() = entries(i + 1), packed As Byte() = raw.Clone()
            If New CitiesXL_PakUnpak.RePak().CompressBytes(packed) >= raw.Length Then packed = raw
            index.Write(packed.Length) : index.Write(raw.Length) : index.Write(CInt(data.Position)) : index.Write(New Byte(23) {})
            index.Write(entries(i).Length + 1) : index.Write(Bytes(entries(i))) : index.Write(CByte(0))
            body.Write(packed)
        Next
        Dim header As Byte() = Bytes("MCPK").Concat(New Byte(27) {}).Concat(BitConverter.GetBytes(CInt(data.Position))).Concat(BitConverter.GetBytes(entries.Length \ 2)).ToArray()
        body.Write(CitiesXL_PakUnpak.Unpak.RC4EnDeCrypt(table.ToArray(), New Byte(15) {}))
        Dim all As Byte() = data.ToArray()
        header.CopyTo(all, 0)
        Return all
    End Function

    ''' <summary>Writes an executable shell script that records $0 or $1 in the work folder's file "opened".</summary>
    Protected Sub Recorder(script As String, argument As String)
        Directory.CreateDirectory(Path.GetDirectoryName(script))
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo """ & argument & """ > """ & Path.Combine(Work, "opened") & """" & vbLf)
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
    End Sub

    ''' <summary>What the recorder wrote, waiting for the program that runs it.</summary>
    Protected Function Recorded() As String
        Dim opened = Path.Combine(Work, "opened")
        For wait As Integer = 1 To 50
            If File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(opened).Trim()
    End Function

    ''' <summary>
    ''' Runs the action while each modal window that it opens, a message box or a file or folder
    ''' dialog, is answered with its accept button, or with its cancel button where there is one and
    ''' cancel is set. Gives the windows' titles in order.
    ''' </summary>
    Protected Shared Function Answering(cancel As Boolean, action As Action) As List(Of String)
        Dim titles As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each window In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                       titles.Add(window.Text)
                                       Dim answer = If(If(cancel, window.CancelButton, Nothing), window.AcceptButton)
                                       answer.PerformClick()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return titles
    End Function

    ''' <summary>The main window as the program holds it, loaded from the App.ini in place now.</summary>
    Protected Function MainWindow() As CitiesXL_PakUnpak.PakUnpak
        Dim main = Forms.PakUnpak
        main.Show()
        Return main
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf open Is CitiesXL_PakUnpak.PakUnpak Then DirectCast(open, CitiesXL_PakUnpak.PakUnpak).langue = ""
            open.Dispose()
        Next
        File.Delete(IniFile)
        Directory.Delete(Work, True)
    End Sub
End Class
