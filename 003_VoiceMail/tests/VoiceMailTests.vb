Imports Traysoft.AddTapi
Imports Xunit

' Uses Form1 as a person would, through its buttons, its rings setting and its log; a caller is a
' TcpClient on the line's number.
Public Class VoiceMailTests
    Implements IDisposable

    ''' <summary>
    ''' Resolved from the test binaries' folder, not the current directory. Field initializers run
    ''' before the constructor changes directory, so this path stays fixed.
    ''' </summary>
    Private ReadOnly linesFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lines.txt")
    ''' <summary>
    ''' Snapshot of the line list taken before any test runs. Dispose and the tests write it back
    ''' after they edit the file.
    ''' </summary>
    Private ReadOnly lines As String = File.ReadAllText(linesFile)
    Private ReadOnly form As Form1

    ''' <summary>
    ''' Each xUnit test gets a new instance, so every test starts with a fresh, shown Form1 and the
    ''' original line list.
    ''' </summary>
    Public Sub New()
        'Started from bin/Debug of the program, so ..\..\Wavs holds the greetings.
        Directory.SetCurrentDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug"))
        ' Installs a Windows Forms context on the test thread, so work posted to it runs whenever
        ' WaitFor pumps messages.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        form = New Form1()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        ' Restores lines.txt even when a test failed partway through editing it.
        File.WriteAllText(linesFile, lines)
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Searches nested containers too. A missing name throws on index 0, and a control of the
        ' wrong type throws on the cast.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Private Function Log() As String
        Return String.Join(vbLf, Find(Of ListBox)("listBoxLog").Items.Cast(Of String)())
    End Function

    'Lets the form handle its events until the condition holds, ten seconds at most.
    Private Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(10)
        While Not condition() AndAlso DateTime.Now < giveUp
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        ' Checks once more after the loop, so a ten-second timeout fails the test instead of
        ' passing silently.
        Assert.True(condition())
    End Sub

    'Clicks the button and closes the message box it shows; returns the box's caption.
    Private Function ClickForMessageBox(ByVal button As String) As String
        Dim caption As String = Nothing
        Dim timer As New System.Windows.Forms.Timer()
        timer.Interval = 200
        ' PerformClick blocks while the modal box is up. The modal loop still runs this tick,
        ' which closes any form other than the main one. If no box ever appears, the caption stays
        ' Nothing.
        AddHandler timer.Tick, Sub()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                                   If box IsNot Nothing Then
                                       caption = box.Text
                                       box.Close()
                                   End If
                               End Sub
        timer.Start()
        Find(Of Button)(button).PerformClick()
        timer.Dispose()
        Return caption
    End Function

    Private Function Caller(ByVal callerId As String) As TcpClient
        Dim client As New TcpClient("localhost", 5001)
        ' Reads fail after ten seconds instead of hanging the test run.
        client.ReceiveTimeout = 10000
        ' The first line sent is the caller ID.
        Say(client, callerId)
        Return client
    End Function

    Private Sub Say(ByVal client As TcpClient, ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text & vbLf)
        client.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    <Fact>
    Public Sub SlotsShowTheLinesAndFollowTheLineList()
        Assert.Equal("Voice Line 1", Find(Of TextBox)("textBoxLine1").Text)
        Assert.Equal("Data Line", Find(Of TextBox)("textBoxLine3").Text)
        Assert.True(Find(Of Button)("buttonLine3Open").Enabled)
        Assert.False(Find(Of Button)("buttonLine3Close").Enabled)
        Assert.Equal("", Find(Of TextBox)("textBoxLine4").Text)
        Assert.False(Find(Of Button)("buttonLine4Open").Enabled)

        ' Entries take the form number, type, name. The form is expected to notice the file change
        ' without a restart, hence the WaitFor.
        File.AppendAllText(linesFile, "5004 voice Voice Line 4" & vbLf)
        WaitFor(Function() Find(Of TextBox)("textBoxLine4").Text = "Voice Line 4")
        Assert.True(Find(Of Button)("buttonLine4Open").Enabled)

        File.WriteAllText(linesFile, lines)
        WaitFor(Function() Find(Of TextBox)("textBoxLine4").Text = "")
        Assert.False(Find(Of Button)("buttonLine4Open").Enabled)
    End Sub

    <Fact>
    Public Sub OpenAnswersOnTheLineAndCloseStops()
        Find(Of Button)("buttonLine1Open").PerformClick()
        Assert.False(Find(Of Button)("buttonLine1Open").Enabled)
        Assert.True(Find(Of Button)("buttonLine1Close").Enabled)
        Caller("5551234").Close()

        Find(Of Button)("buttonLine1Close").PerformClick()
        Assert.True(Find(Of Button)("buttonLine1Open").Enabled)
        Assert.False(Find(Of Button)("buttonLine1Close").Enabled)
        ' Once the line is closed nothing listens on 5001, so the connection is refused.
        Assert.Throws(Of SocketException)(Function() New TcpClient("localhost", 5001))
    End Sub

    <Fact>
    Public Sub OpenRefusesALineWithoutVoiceOrThatCannotListen()
        ' A data line is refused with a message box whose caption is empty.
        Assert.Equal("", ClickForMessageBox("buttonLine3Open"))
        Assert.True(Find(Of Button)("buttonLine3Open").Enabled)

        Dim otherProgram As New TcpListener(IPAddress.Loopback, 5002)
        otherProgram.Start()
        Try
            Assert.Equal("TapiException!", ClickForMessageBox("buttonLine2Open"))
            Assert.True(Find(Of Button)("buttonLine2Open").Enabled)
        Finally
            otherProgram.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub RingsSettingGoesToEveryLine()
        ' Setting Value raises the control's change event, which must reach every line in
        ' TapiApp.Lines.
        Find(Of NumericUpDown)("numericUpDownRings").Value = 3
        Assert.All(TapiApp.Lines, Sub(line) Assert.Equal(3, line.RingsToAnswer))
    End Sub

    <Fact>
    Public Sub AnsweredCallIsGreetedRecordedAndPlayedBack()
        Find(Of Button)("buttonLine1Open").PerformClick()
        Using client As TcpClient = Caller("5551234")
            WaitFor(Function() Log().Contains("Incoming call from 5551234 on line 'Voice Line 1'."))
            WaitFor(Function() Log().Contains("Answered call from 5551234."))
            WaitFor(Function() Log().Contains("Recording message Voicemail_"))
            ' ReadBytes blocks until the full count has arrived or the stream ends.
            Dim heard As New BinaryReader(client.GetStream())
            Say(client, "Hello, this is a test")
            Say(client, "#")
            'welcome, leavemsg, beep and listenmsg: silence.
            Assert.Equal(4 * 4000, heard.ReadBytes(4 * 4000).Count(Function(b) b = &H80))

            Say(client, "1")
            Dim rest As New MemoryStream()
            ' Reads until the far side closes, so the call must end by itself after playback.
            client.GetStream().CopyTo(rest)
            ' ISO-8859-1 maps each byte to the same code point, so 0x80 becomes ChrW(&H80). ASCII
            ' would not do this.
            Assert.Equal("Hello, this is a test" & New String(ChrW(&H80), 4000), _
                         Encoding.GetEncoding("iso-8859-1").GetString(rest.ToArray()))
        End Using

        ' "Recording message " is 18 characters, so Substring(18) leaves only the file name,
        ' relative to the current directory.
        Dim fileName As String = Log().Split(CChar(vbLf)).Last(Function(l) l.StartsWith("Recording message ")).Substring(18)
        Dim recorded As Byte() = File.ReadAllBytes(fileName)
        File.Delete(fileName)
        ' 21 is the byte length of the spoken text. The recording holds that length at offset 40,
        ' with the data starting at offset 44.
        Assert.Equal(21, BitConverter.ToInt32(recorded, 40))
        Assert.Equal("Hello, this is a test", Encoding.ASCII.GetString(recorded, 44, recorded.Length - 44))
    End Sub

    <Fact>
    Public Sub CallerHangingUpIsLogged()
        Find(Of Button)("buttonLine1Open").PerformClick()
        Using client As TcpClient = Caller("5551234")
            WaitFor(Function() Log().Contains("Answered call from 5551234."))
        End Using
        WaitFor(Function() Log().Contains("The caller hung up."))
    End Sub

    <Fact>
    Public Sub TapiErrorAndLineClosedAreLogged()
        Find(Of Button)("buttonLine1Open").PerformClick()
        ' Connecting and closing without sending a caller ID is what makes the line raise its
        ' error.
        Using client As New TcpClient("localhost", 5001)
        End Using
        WaitFor(Function() Log().Contains("TapiError event, line 'Voice Line 1'. "))

        File.WriteAllText(linesFile, lines.Replace("5001 voice Voice Line 1", ""))
        WaitFor(Function() Log().Contains("LineClosed event, line 'Voice Line 1' was forcibly closed by Windows."))
        WaitFor(Function() Find(Of TextBox)("textBoxLine1").Text = "Voice Line 2")
    End Sub
End Class
