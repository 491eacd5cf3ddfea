'TAPI-specific namespaces
Imports Traysoft.AddTapi

Public Partial Class Form1
    Public Sub New()
        InitializeComponent()
    End Sub

    'We use delegate to communicate with the user interface thread from incoming call thread.
    Public Delegate Sub AddListItem(ByVal item As String)
    ''' <summary>
    ''' Holds the delegate built in Form1_Load. CallHandler passes it to listBoxLog.Invoke so that
    ''' log lines are added on the UI thread.
    ''' </summary>
    Private m_addToLogDelegate As AddListItem

    ''' <summary>
    ''' Runs once when the form loads. It creates the log delegate, starts TAPI under the name
    ''' "VoiceMail", subscribes to the library events and then fills in the five line rows. If any
    ''' step throws, the error is shown and the form closes.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The delegate is created before TAPI starts, so it already exists by the time any line
        ' can be opened and CallHandler can run.
        m_addToLogDelegate = New AddListItem(AddressOf AddToLog)

        Try
            'Initialize the TAPI application object.
            TapiApp.Initialize("VoiceMail")

            'Add event handlers.
            AddHandler TapiApp.TapiError, AddressOf Me.OnTapiError
            ' Adding or removing a line changes TapiApp.Lines, so both the LineAdded and
            ' LineRemoved handlers only redraw the line rows.
            AddHandler TapiApp.LineAdded, AddressOf Me.OnLineAdded
            AddHandler TapiApp.LineClosed, AddressOf Me.OnLineClosed
            AddHandler TapiApp.LineRemoved, AddressOf Me.OnLineRemoved
            AddHandler TapiApp.IncomingCall, AddressOf Me.OnIncomingCall

            'Update window controls.
            UpdateFormControls()

        Catch tapiEx As TapiException
            ' Closing the form here still raises FormClosed, so Form1_FormClosed calls
            ' TapiApp.Shutdown even when Initialize failed.
            MessageBox.Show(tapiEx.Message, "TapiException!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Shuts TAPI down when the window closes. Errors are only shown, so the form still finishes
    ''' closing.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            TapiApp.Shutdown()
        Catch tapiEx As TapiException
            MessageBox.Show(tapiEx.Message, "TapiException!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Answers each call on a line opened by OpenLine, which passes this method to TapiLine.Open.
    ''' It plays the greeting, records a message into a file named from the current time, and offers
    ''' to play it back. It then says goodbye. Every call to objCall can end in
    ''' TapiDisconnectException when the caller hangs up, and the Finally block disconnects the call
    ''' on every exit path.
    ''' </summary>
    Private Sub CallHandler(ByVal objCall As TapiCall)
        Try
            'The caller needs to be intercepted by the call handler, 
            'which would listen to the call and play and/or record audio 
            'until the call gets disconnected.
            Dim msg As String
            Dim timeStamp As DateTime
            Dim fileName As String

            Try
                ' This code is not on the UI thread, so log lines go through listBoxLog.Invoke.
                ' Invoke blocks until the UI thread has added the line.
                msg = String.Format("Answered call from {0}.", objCall.CallerID)
                listBoxLog.Invoke(m_addToLogDelegate, New Object() {msg})

                'Play the greeting.
                objCall.Play("..\..\Wavs\welcome.wav")
                objCall.Play("..\..\Wavs\leavemsg.wav")
                objCall.Play("..\..\Wavs\beep.wav")

                ' The 30 passed to WaitUntilDone limits how long the greeting can hold up the call
                ' before recording starts.
                objCall.WaitUntilDone(30) 'In case something goes wrong...

                'Start recording until 60 seconds elapse or a key
                'is pressed on the keypad.
                timeStamp = DateTime.Now
                ' The date and time parts are not zero-padded. At 9:05:07 the name ends in
                ' "_9_5_7.wav". Two calls answered in the same second get the same name. The path
                ' is relative, so the file goes in the current directory.
                fileName = String.Format("Voicemail_{0}_{1}_{2}_{3}_{4}_{5}.wav", _
                                       timeStamp.Year, timeStamp.Month, timeStamp.Day, _
                                       timeStamp.Hour, timeStamp.Minute, timeStamp.Second)
                ' Any prompt still playing is stopped first, so the recording does not begin while
                ' audio is going out.
                objCall.StopPlayback() 'Just in case we haven't finished playing the above .wav files.
                objCall.StartRecording(fileName)
                msg = "Recording message " & fileName
                listBoxLog.Invoke(m_addToLogDelegate, New Object() {msg})

                ' The digit returned here is thrown away. Any key press, or 60 seconds of silence,
                ' ends the recording.
                objCall.WaitForDigit(60) 'Waits until 60 seconds elapse or a key is pressed.
                objCall.StopRecording()

                'Read back the message if requested by the caller.
                objCall.Play("..\..\Wavs\listenmsg.wav")
                ' Only the key "1" pressed within 10 seconds replays the message. Any other key,
                ' or no key, goes straight to the goodbye.
                If objCall.WaitForDigit(10) = "1" Then
                    ' The file name from above is reused, so the caller hears exactly the file
                    ' that was just recorded.
                    objCall.Play(fileName, True)
                    objCall.WaitUntilDone(60)
                End If


                objCall.Play("..\..\Wavs\goodbye.wav", True)
                objCall.WaitUntilDone(10)
            Catch tapiDiscEx As TapiDisconnectException
                ' A hang-up is the expected way for a call to end early. It is logged as a normal
                ' event, and the call is still disconnected in Finally.
                listBoxLog.Invoke(m_addToLogDelegate, New Object() {"The caller hung up."})
            Catch ex As Exception
                'Write the msg into our log window.
                msg = String.Format("Exception in CallHandler! {0}", ex.Message)
                listBoxLog.Invoke(m_addToLogDelegate, New Object() {msg})
            End Try
        Finally
            'Disconnect this call if it's active.
            objCall.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the line at this index for answering calls. An index at or past Lines.Count is
    ''' ignored. The library shows lines without voice support in a message box and leaves them
    ''' closed.
    ''' </summary>
    Private Sub OpenLine(ByVal lineIndex As Integer)
        Try
            If Not (lineIndex < TapiApp.Lines.Count) Then
                Return
            End If

            Dim objLine As TapiLine = TapiApp.Lines(lineIndex)
            If Not objLine.SupportsVoice Then
                MessageBox.Show("This line does not support audio playback/recording" _
                   & " and cannot be used to answer calls and play messages to the callers. " _
                   & "If this is a voice modem, make sure you have installed TAPI-compatible " _
                   & "voice driver for the modem.")
                Return
            End If

            'Using the CallHandler eliminates the need to implement
            'TapiEventHandler.IncomingCall for this line,
            'as the currently implemented event handler will be used instead.
            objLine.Open(True, AddressOf Me.CallHandler)
            ' The ring count is applied when the line opens. Later changes reach this line through
            ' numericUpDownRings_ValueChanged.
            objLine.RingsToAnswer = numericUpDownRings.Value
            ' The rows are redrawn so this line's Close button becomes enabled and its Open button
            ' disabled.
            UpdateFormControls()
        Catch tapiEx As TapiException
            MessageBox.Show(tapiEx.Message, "TapiException!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the line at this index and redraws the rows. An out-of-range index is ignored, just
    ''' as in OpenLine.
    ''' </summary>
    Private Sub CloseLine(ByVal lineIndex As Integer)
        Try
            If Not (lineIndex < TapiApp.Lines.Count) Then
                Return
            End If

            Dim objLine As TapiLine = TapiApp.Lines(lineIndex)
            objLine.Close()
            UpdateFormControls()
        Catch tapiEx As TapiException
            MessageBox.Show(tapiEx.Message, "TapiException!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' args.Line is Nothing when an error is not tied to a line, so the message includes the line
    ''' name only when there is one.
    ''' </summary>
    Private Sub OnTapiError(ByVal sender As Object, ByVal args As TapiErrorEventArgs)
        Dim msg As String
        If (Not args.Line Is Nothing) Then
            msg = String.Format("TapiError event, line '{0}'. {1}", _
                               args.Line.Name, args.Message)
        Else
            msg = String.Format("TapiError event. {0}", args.Message)
        End If

        AddToLog(msg)
    End Sub

    Private Sub OnLineAdded(ByVal sender As Object, ByVal args As TapiEventArgs)
        'A new line was installed on the machine.
        UpdateFormControls()
    End Sub

    ''' <summary>
    ''' When Windows closes a line by force, the event is logged and the row is redrawn, because
    ''' IsOpen for that line has changed.
    ''' </summary>
    Private Sub OnLineClosed(ByVal sender As Object, ByVal args As TapiEventArgs)
        'The line was forcibly closed by Windows and
        'cannot be used until some other application has shut 
        'down or released the line.
        Dim msg As String = String.Format("LineClosed event, line '{0}' was forcibly closed by Windows.", _
                                         args.Line.Name)

        AddToLog(msg)
        UpdateFormControls()
    End Sub

    Private Sub OnLineRemoved(ByVal sender As Object, ByVal args As TapiEventArgs)
        UpdateFormControls()
    End Sub

    ''' <summary>
    ''' Only logs the call. The answering itself is done by the CallHandler given to the line when
    ''' it was opened.
    ''' </summary>
    Private Sub OnIncomingCall(ByVal sender As Object, ByVal args As TapiEventArgs)
        Dim msg As String = String.Format("Incoming call from {0} on line '{1}'.", _
                                         args.Call.CallerID, args.Line.Name)
        AddToLog(msg)
    End Sub

    ''' <summary>
    ''' Keeps five fixed rows in step with TapiApp.Lines. Each row is blanked and both its buttons
    ''' disabled first, so a row whose line was removed ends up empty. A line that exists gets
    ''' exactly one button enabled: Close if open, Open if closed. Lines past the fifth are not
    ''' shown.
    ''' </summary>
    Private Sub UpdateFormControls()
        textBoxLine1.Text = ""
        buttonLine1Open.Enabled = False
        buttonLine1Close.Enabled = False
        If TapiApp.Lines.Count >= 1 Then
            Dim objLine1 As TapiLine = TapiApp.Lines(0)
            textBoxLine1.Text = objLine1.Name

            If objLine1.IsOpen Then
                buttonLine1Close.Enabled = True
            Else
                buttonLine1Open.Enabled = True
            End If
        End If

        textBoxLine2.Text = ""
        buttonLine2Open.Enabled = False
        buttonLine2Close.Enabled = False
        If TapiApp.Lines.Count >= 2 Then
            Dim objLine2 As TapiLine = TapiApp.Lines(1)
            textBoxLine2.Text = objLine2.Name

            If objLine2.IsOpen Then
                buttonLine2Close.Enabled = True
            Else
                buttonLine2Open.Enabled = True
            End If
        End If

        textBoxLine3.Text = ""
        buttonLine3Open.Enabled = False
        buttonLine3Close.Enabled = False
        If TapiApp.Lines.Count >= 3 Then
            Dim objLine3 As TapiLine = TapiApp.Lines(2)
            textBoxLine3.Text = objLine3.Name

            If objLine3.IsOpen Then
                buttonLine3Close.Enabled = True
            Else
                buttonLine3Open.Enabled = True
            End If
        End If

        textBoxLine4.Text = ""
        buttonLine4Open.Enabled = False
        buttonLine4Close.Enabled = False
        If TapiApp.Lines.Count >= 4 Then
            Dim objLine4 As TapiLine = TapiApp.Lines(3)
            textBoxLine4.Text = objLine4.Name

            If objLine4.IsOpen Then
                buttonLine4Close.Enabled = True
            Else
                buttonLine4Open.Enabled = True
            End If
        End If

        textBoxLine5.Text = ""
        buttonLine5Open.Enabled = False
        buttonLine5Close.Enabled = False
        If TapiApp.Lines.Count >= 5 Then
            Dim objLine5 As TapiLine = TapiApp.Lines(4)
            textBoxLine5.Text = objLine5.Name

            If objLine5.IsOpen Then
                buttonLine5Close.Enabled = True
            Else
                buttonLine5Open.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the new ring count on every line, open or closed, so lines opened later agree with the
    ''' control.
    ''' </summary>
    Private Sub numericUpDownRings_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numericUpDownRings.ValueChanged
        Dim objLine As TapiLine
        For Each objLine In TapiApp.Lines
            objLine.RingsToAnswer = numericUpDownRings.Value
        Next
    End Sub

    ''' <summary>
    ''' ListBox.Items.Add returns the index of the new item. Setting TopIndex to that index scrolls
    ''' the list so the newest entry can be seen.
    ''' </summary>
    Private Sub AddToLog(ByVal msg As String)
        Dim index As Integer = listBoxLog.Items.Add(msg)
        listBoxLog.TopIndex = index
    End Sub

    ''' <summary>
    ''' Each button passes its row number minus one, matching the index that UpdateFormControls used
    ''' to fill that row.
    ''' </summary>
    Private Sub buttonLine1Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine1Open.Click
        OpenLine(0)
    End Sub

    Private Sub buttonLine2Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine2Open.Click
        OpenLine(1)
    End Sub

    Private Sub buttonLine3Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine3Open.Click
        OpenLine(2)
    End Sub

    Private Sub buttonLine4Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine4Open.Click
        OpenLine(3)
    End Sub

    Private Sub buttonLine5Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine5Open.Click
        OpenLine(4)
    End Sub

    Private Sub buttonLine1Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine1Close.Click
        CloseLine(0)
    End Sub

    Private Sub buttonLine2Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine2Close.Click
        CloseLine(1)
    End Sub

    Private Sub buttonLine3Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine3Close.Click
        CloseLine(2)
    End Sub

    Private Sub buttonLine4Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine4Close.Click
        CloseLine(3)
    End Sub

    Private Sub buttonLine5Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLine5Close.Click
        CloseLine(4)
    End Sub
End Class
