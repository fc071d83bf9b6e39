''' <summary>
''' Starts the board stand-in (stubs/board.sh) at a path of its own and gathers, in hex, the bytes
''' that it receives.
''' </summary>
Public Class BoardFixture
    Implements IDisposable
    Public ReadOnly Port As String = IO.Path.Combine(IO.Path.GetTempPath(), "rov-test-board")
    ReadOnly board As Process
    ''' <summary>
    ''' received is appended on the output-reading thread and read and cleared by Take on the test
    ''' thread, so both sides lock on it.
    ''' </summary>
    ReadOnly received As New Text.StringBuilder

    Public Sub New()
        ' The script is found by climbing four directories from the test build's base directory,
        ' so it depends on where the tests are built.
        Dim script = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/board.sh")
        ' setsid gives the board a process group of its own, so Dispose ends socat and od with it.
        board = Process.Start(New ProcessStartInfo("setsid", "bash " & script & " " & Port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Each output line is appended with no separator, so Take sees the lines joined into one
        ' string; Append adds nothing when e.Data is Nothing at end of stream.
        AddHandler board.OutputDataReceived, Sub(s, e)
                                                 SyncLock received
                                                     received.Append(e.Data)
                                                 End SyncLock
                                             End Sub
        ' Reading starts only after the handler is attached, so no line is raised without it.
        board.BeginOutputReadLine()
        ' The wait has no time limit: if the script never creates the file at Port, the
        ' constructor keeps waiting.
        Do Until IO.File.Exists(Port)
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Waits until the board has received as much as expected, 3 s at most, and takes it.</summary>
    Public Function Take(ByVal expected As String) As String
        Dim until = Now.AddSeconds(3)
        Do
            ' Pumping before each check gives the form time to write and the board time to report,
            ' so every call lasts at least 150 ms.
            Pump(150)
            SyncLock received
                Dim got = received.ToString().Trim()
                ' The length compares characters of hex text, not byte values: "dd 00" is five
                ' characters, so any two bytes end the wait and the caller asserts the content.
                ' Take("") ends after the first pump, which lets a test check that nothing
                ' arrived.
                If got.Length >= expected.Length OrElse Now > until Then
                    ' Clearing under the same lock means the next Take sees only bytes that arrive
                    ' after this one.
                    received.Clear()
                    Return got
                End If
            End SyncLock
        Loop
    End Function

    ''' <summary>
    ''' The form's timers and events run only while its messages are processed, so waiting pumps
    ''' them with DoEvents instead of sleeping outright.
    ''' </summary>
    Public Shared Sub Pump(ByVal ms As Integer)
        Dim until = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Ends the line as a pulled cable would; the board opens a new one at the same path.</summary>
    Public Sub Unplug()
        ' -g limits the match to the board's process group, whose id is board.Id under setsid, and
        ' -x matches only the exact name socat, so the script keeps running to reopen the line.
        Process.Start("pkill", "-g " & board.Id & " -x socat").WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The negative id signals the whole process group, and "--" stops kill reading "-id" as an
        ' option.
        Process.Start("kill", "-- -" & board.Id).WaitForExit()
    End Sub
End Class

Public Class Form1Tests
    Implements IClassFixture(Of BoardFixture), IDisposable
    ReadOnly board As BoardFixture
    ReadOnly form As New ROV_control_center.Form1
    ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks only while messages are pumped, so boxes close during Pump, not
    ''' while the test thread blocks elsewhere.
    ''' </summary>
    ReadOnly closer As New Timer With {.Interval = 100}

    Public Sub New(ByVal board As BoardFixture)
        Me.board = board
        ' MessageBox.Show is modal: close each box the form opens and keep its text.
        AddHandler closer.Tick, Sub()
                                    ' The boxes are matched by type name, and ToList takes a
                                    ' snapshot because closing a box changes OpenForms during the
                                    ' loop.
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "MessageBoxForm").ToList()
                                        ' The text is read through reflection from the non-public
                                        ' field msgbox_text, so this depends on the box type
                                        ' having that field.
                                        messages.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                        box.Close()
                                    Next
                                    ' A box a tick would never end: fail at the tenth.
                                    Assert.True(messages.Count < 10, String.Join(" / ", messages.Distinct()))
                                End Sub
        closer.Start()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Mono's SerialPort joins no container, so disposing the form leaves the port open.
        Disconnect()
        closer.Dispose()
        form.Dispose()
    End Sub

    Function Find(ByVal name As String) As Object
        ' The search covers nested controls, and indexing (0) throws when no control has the name.
        ' The result is Object, so callers reach Text, Enabled, Checked and Value late bound.
        Return form.Controls.Find(name, True)(0)
    End Function

    Sub Connect()
        Find("COMportNameBox").Text = board.Port
        Find("connect_button").PerformClick()
        ' Every test that connects asserts here that the board received 00 ff 08 on connect.
        Assert.Equal("00 ff 08", board.Take("00 ff 08"))
    End Sub

    Sub Disconnect()
        Find("disconnect_button").PerformClick()
        ' The board opens its line again once the form has closed it.
        BoardFixture.Pump(300)
    End Sub

    ''' <summary>Raises a protected On... event of a control, as Windows Forms does for mouse and keys.</summary>
    Sub Raise(ByVal target As Control, ByVal name As String, ByVal e As EventArgs)
        ' For example, name "KeyDown" invokes the protected OnKeyDown; BindingFlags.NonPublic is
        ' needed because those methods are not public.
        target.GetType().GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Function Key(ByVal code As Keys) As String
        ' Keys are raised on the form itself, not on a button.
        Return Hold(form, "Key", New KeyEventArgs(code))
    End Function

    Function Mouse(ByVal button As String) As String
        ' The arguments are one left click at (5, 5) with no wheel movement.
        Return Hold(Find(button), "Mouse", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Function

    ''' <summary>Holds a key or mouse button down, then lets it go, and returns what the board received each time.</summary>
    Function Hold(ByVal target As Control, ByVal kind As String, ByVal e As EventArgs) As String
        Raise(target, kind & "Down", e)
        ' Raise returns at once, so each Take waits for the board to receive the bytes. For
        ' forward_button the result is "dd 28 / dd 00".
        Dim pressed = board.Take("dd 00")
        Raise(target, kind & "Up", e)
        Return pressed & " / " & board.Take("dd 00")
    End Function

    ReadOnly controls As String() = {"ascend_button", "descend_button", "forward_button", "reverse_button", "left_button",
        "right_button", "LED_checkbox", "pwm_up", "pwm_down", "pwm_indicator"}

    <Fact>
    Public Sub ConnectResetsTheBoardAndUnlocksTheControls()
        ' Both a missing device and an empty name should fail with the same message, which the
        ' final assertion counts as exactly two.
        For Each name In {"/dev/no-such-port", ""}
            Find("COMportNameBox").Text = name
            Find("connect_button").PerformClick()
        Next
        ' The pump lets the closer timer close both boxes and record their text.
        BoardFixture.Pump(300)
        Assert.All(controls, Sub(c) Assert.False(Find(c).Enabled))

        Connect()
        Assert.All(controls, Sub(c) Assert.True(Find(c).Enabled))
        Assert.False(Find("COMportNameBox").Enabled)
        Assert.False(Find("timeout_box").Enabled)
        Assert.Equal(Enumerable.Repeat("Selected COM port wasn't found on this machine, or baudrate is out of range.", 2), messages)
    End Sub

    <Fact>
    Public Sub DisconnectLocksTheControlsAndConnectResetsAgain()
        Connect()
        Disconnect()
        ' Take("") after Disconnect checks that disconnecting sends the board nothing.
        Assert.Equal("", board.Take(""))
        Assert.All(controls, Sub(c) Assert.False(Find(c).Enabled))
        Assert.True(Find("COMportNameBox").Enabled)
        Assert.True(Find("timeout_box").Enabled)
        Connect()
        Assert.Empty(messages)

        ' A lost line disconnects with one message, not one a tick.
        board.Unplug()
        ' The key press makes the form write to the ended line; the one-second pump spans about
        ' ten closer ticks, yet only one message may appear.
        Raise(form, "KeyDown", New KeyEventArgs(Keys.W))
        BoardFixture.Pump(1000)
        Assert.Single(messages)
        Assert.All(controls, Sub(c) Assert.False(Find(c).Enabled))
        ' Connecting again shows the board reopened its line after Unplug.
        Connect()
    End Sub

    <Fact>
    Public Sub EnableTimeoutSetsTheWriteTimeoutOfThePort()
        ' SerialPort1 is read as a non-public property through reflection; port is Object, so
        ' WriteTimeout is read late bound.
        Dim port = form.GetType().GetProperty("SerialPort1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
        Connect()
        Assert.Equal(500, port.WriteTimeout)
        Disconnect()
        Find("timeout_box").Checked = False
        Connect()
        ' With timeout_box cleared before connecting, the port's timeout is
        ' SerialPort.InfiniteTimeout instead of 500.
        Assert.Equal(IO.Ports.SerialPort.InfiniteTimeout, port.WriteTimeout)
    End Sub

    <Fact>
    Public Sub DriveSendsOneHorizontalMoveAtATime()
        Connect()
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        Raise(Find("forward_button"), "MouseDown", e)
        Assert.Equal("dd 28", board.Take("dd 28"))
        ' While forward is held, the other three horizontal buttons are disabled.
        Assert.Equal({False, False, False}, {Find("reverse_button").Enabled, Find("left_button").Enabled, Find("right_button").Enabled})
        Raise(Find("forward_button"), "MouseUp", e)
        Assert.Equal("dd 00", board.Take("dd 00"))
        Assert.Equal({True, True, True}, {Find("reverse_button").Enabled, Find("left_button").Enabled, Find("right_button").Enabled})

        Assert.Equal("dd 14 / dd 00", Mouse("reverse_button"))
        Assert.Equal("dd 18 / dd 00", Mouse("left_button"))
        Assert.Equal("dd 24 / dd 00", Mouse("right_button"))
        Assert.Equal("dd 28 / dd 00", Key(Keys.W))
        Assert.Equal("dd 14 / dd 00", Key(Keys.S))
        Assert.Equal("dd 18 / dd 00", Key(Keys.A))
        Assert.Equal("dd 24 / dd 00", Key(Keys.D))
    End Sub

    <Fact>
    Public Sub AscendAndDescendReleaseOnlyTheirOwnBit()
        Connect()
        Assert.Equal("dd 01 / dd 00", Mouse("ascend_button"))
        Assert.Equal("dd 02 / dd 00", Mouse("descend_button"))
        Assert.Equal("dd 01 / dd 00", Key(Keys.Q))
        Assert.Equal("dd 02 / dd 00", Key(Keys.E))

        Raise(form, "KeyDown", New KeyEventArgs(Keys.W))
        ' With W held, pressing Q sends 29 (28 with 01 set) and releasing Q sends 28, so W's bits
        ' stay.
        Assert.Equal("dd 29 / dd 28", Key(Keys.Q))
        Raise(form, "KeyUp", New KeyEventArgs(Keys.W))
        Assert.Equal("dd 00", board.Take("dd 00"))
    End Sub

    <Fact>
    Public Sub LightingKeepsItsBitThroughMoves()
        Connect()
        Find("LED_checkbox").Checked = True
        Assert.Equal("dd 40", board.Take("dd 40"))
        ' With the light on, 40 is combined into each move: W gives 68 (28 with 40), and release
        ' falls back to 40.
        Assert.Equal("dd 68 / dd 40", Key(Keys.W))
        Raise(form, "KeyDown", New KeyEventArgs(Keys.Q))
        Assert.Equal("dd 41", board.Take("dd 41"))
        Find("LED_checkbox").Checked = False
        ' Clearing the light leaves only the held Q's 01.
        Assert.Equal("dd 01", board.Take("dd 01"))
    End Sub

    <Fact>
    Public Sub BrightnessStepsStayWithinTheTenLevels()
        Connect()
        Dim sent As New List(Of String)
        For Each button In {"pwm_up", "pwm_up", "pwm_down", "pwm_down", "pwm_down"}
            Find(button).PerformClick()
            ' The indicator's value is joined to the bytes, so each entry checks both what was
            ' sent and what is shown.
            sent.Add(board.Take("ff 00") & " " & Find("pwm_indicator").Value)
        Next
        ' The first pwm_up shows 2, so the level starts at 1; the third pwm_down at level 1 stays
        ' at 1 and resends ff 08.
        Assert.Equal({"ff 0c 2", "ff 14 3", "ff 0c 2", "ff 08 1", "ff 08 1"}, sent)

        sent.Clear()
        For i = 1 To 10
            Find("pwm_up").PerformClick()
            sent.Add(board.Take("ff 00"))
        Next
        ' From level 1, nine presses reach 10, and the tenth press resends ff bc without going
        ' higher.
        Assert.Equal({"ff 0c", "ff 14", "ff 20", "ff 30", "ff 44", "ff 5c", "ff 78", "ff 98", "ff bc", "ff bc"}, sent)
        Assert.Equal(10, Find("pwm_indicator").Value)
    End Sub

    <Fact>
    Public Sub InvertSwapsTheDirections()
        Connect()
        ' Steering inversion swaps left and right for keys and buttons but leaves W unchanged;
        ' control inversion then swaps forward with reverse and ascend with descend.
        Find("SteeringInvertCheck").Checked = True
        Assert.Equal("dd 24 / dd 00", Key(Keys.A))
        Assert.Equal("dd 18 / dd 00", Mouse("right_button"))
        Assert.Equal("dd 28 / dd 00", Key(Keys.W))

        Find("ControlInvertCheck").Checked = True
        Assert.Equal("dd 14 / dd 00", Key(Keys.W))
        Assert.Equal("dd 28 / dd 00", Mouse("reverse_button"))
        Assert.Equal("dd 02 / dd 00", Key(Keys.Q))
        Assert.Equal("dd 01 / dd 00", Mouse("descend_button"))
    End Sub

    <Fact>
    Public Sub TheProgramStartsWithTheForm()
        Dim started As Form = Nothing
        Dim look As New Timer With {.Interval = 100}
        AddHandler look.Tick, Sub()
                                  ' Invoking the entry point runs the program's own message loop,
                                  ' which returns only after its form closes. This tick finds that
                                  ' second Form1, which is not the test's form, and closes it.
                                  started = Application.OpenForms.OfType(Of ROV_control_center.Form1)().FirstOrDefault(Function(o) o IsNot form)
                                  started?.Close()
                              End Sub
        look.Start()
        GetType(ROV_control_center.Form1).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        look.Dispose()
        Assert.Equal("ROV Control Center", started.Text)
    End Sub
End Class
