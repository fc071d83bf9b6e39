''' <summary>
''' Drives a device over a serial port from a form: buttons, the W, A, S, D, Q and E keys and an LED
''' checkbox edit bits of one output byte, and a timer sends that byte and a duty value as two-byte
''' frames. Connect opens the port with the chosen write timeout, calls reset to clear the state and
''' send one raw zero byte, then starts the timer. Disconnect stops the timer, locks the controls
''' and closes the port. The direction handlers only change mega8_outputs through PressKey and
''' ReleaseKey, and nothing is written until a tick sees that byte differ from old_mega8_outputs.
''' The speed buttons set pwm_ready, and the next tick sends the duty once and clears the flag.
''' </summary>
Public Class Form1
    Public Delegate Sub TextBox1Callback(ByVal data As Byte)
    ''' <summary>
    ''' Two-byte transmit buffer with indices 0 and 1. A tick fills it with a leader byte and a
    ''' value, while reset sends only index 0.
    ''' </summary>
    Dim uart_out(1) As Byte
    ''' <summary>
    ''' Duty value sent after the &amp;HFF leader. Reset sets it to 8, and the speed buttons keep it
    ''' between 8 and 188.
    ''' </summary>
    Dim pwm_duty As Byte
    Dim pwm_duty_saved As Byte
    ''' <summary>
    ''' Output bits edited by PressKey, ReleaseKey and the LED checkbox. No path sets bit 7, so the
    ''' value never exceeds &amp;H7F and never equals the &amp;HDD or &amp;HFF leader bytes.
    ''' </summary>
    Dim mega8_outputs As Byte
    ''' <summary>
    ''' Last output byte a tick sent. A tick writes only when mega8_outputs differs from it.
    ''' </summary>
    Dim old_mega8_outputs As Byte
    Dim time_counter As Byte
    ''' <summary>
    ''' Speed step from 0 to 9. The indicator shows the step plus one, so 1 to 10.
    ''' </summary>
    Dim dutycnt As Byte
    Dim startbyte As Boolean
    ''' <summary>
    ''' Set when the duty must be sent. The next tick sends it once and clears it.
    ''' </summary>
    Dim pwm_ready As Boolean
    Dim LED_stat As Boolean
    ''' <summary>
    ''' Mirrors SteeringInvertCheck, and swaps the left and right patterns. invertControls likewise
    ''' swaps forward with backward and up with down.
    ''' </summary>
    Dim invertSteering As Boolean
    Dim invertControls As Boolean

    Private Sub connect_button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles connect_button.Click
        Try
            SerialPort1.PortName = COMportNameBox.Text
            ' With the box checked, a stalled write throws TimeoutException after 500 ms, which
            ' reset and the tick catch. Otherwise writes wait until they finish.
            If timeout_box.Checked Then
                SerialPort1.WriteTimeout = 500
            Else
                SerialPort1.WriteTimeout = IO.Ports.SerialPort.InfiniteTimeout
            End If
            ' If Open throws, the remaining steps are skipped, so the controls stay disabled and
            ' the timer stays off.
            SerialPort1.Open() 'Open COM port
            disconnect_button.Enabled = True
            connect_button.Enabled = False
            COMportNameBox.Enabled = False
            ' Runs before the timer starts, so the first tick sees cleared outputs and pwm_ready
            ' set to send the starting duty.
            reset()
            output_update.Enabled = True 'Enable output updater

            'Enable or disable RS232 buttons
            SerialPort1.RtsEnable = False

            ascend_button.Enabled = True
            descend_button.Enabled = True
            forward_button.Enabled = True
            reverse_button.Enabled = True
            left_button.Enabled = True
            right_button.Enabled = True
            LED_checkbox.Enabled = True
            pwm_up.Enabled = True
            pwm_down.Enabled = True
            pwm_indicator.Enabled = True

            timeout_box.Enabled = False
        Catch ex As UnauthorizedAccessException
            MessageBox.Show("This program is forbidden access to the COM port. It may be in use by another application, or blocked for security reasons.")
        Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is ArgumentException
            MessageBox.Show("Selected COM port wasn't found on this machine, or baudrate is out of range.")
        Catch ex As InvalidOperationException
            MessageBox.Show("Selected COM port is already open.")
        End Try


    End Sub

    Private Sub disconnect_button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disconnect_button.Click
        disconnect()
    End Sub

    ''' <summary>
    ''' Stops the timer before closing, so no further tick writes to the port. Both the disconnect
    ''' button and the tick's failure paths call this.
    ''' </summary>
    Private Sub disconnect()

        Try
            connect_button.Enabled = True
            disconnect_button.Enabled = False
            output_update.Enabled = False

            COMportNameBox.Enabled = True

            ascend_button.Enabled = False
            descend_button.Enabled = False
            forward_button.Enabled = False
            reverse_button.Enabled = False
            left_button.Enabled = False
            right_button.Enabled = False
            LED_checkbox.Enabled = False
            pwm_down.Enabled = False
            pwm_up.Enabled = False
            pwm_indicator.Enabled = False

            timeout_box.Enabled = True

            ' Close comes last, so the controls are already reset if it throws
            ' InvalidOperationException.
            SerialPort1.Close()
        Catch ex As InvalidOperationException
            MessageBox.Show("Selected COM port is already closed.")
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.google.com/search?hl=en&q=samplemaker")
    End Sub

    ''' <summary>
    ''' Puts the state back to idle: outputs 0, LED off, duty 8 at step 0 with the indicator at 1,
    ''' and pwm_ready set.
    ''' </summary>
    Private Sub reset()
        startbyte = False
        pwm_ready = True
        LED_stat = False
        ' If the box was checked, this raises CheckedChanged, which clears bit 6. The next line
        ' then zeroes every bit anyway.
        LED_checkbox.Checked = False
        mega8_outputs = 0
        pwm_duty = 8
        dutycnt = 0
        pwm_indicator.Value = dutycnt + 1

        If SerialPort1.IsOpen Then
            Try
                uart_out(0) = mega8_outputs
                ' Writes a single byte with no leader, unlike the two-byte frames the tick sends.
                SerialPort1.Write(uart_out, 0, 1)
            Catch ex As TimeoutException
                MessageBox.Show("The connection timed out. Check hardware connection to device or select a different port.")
            End Try

        Else
            MessageBox.Show("Serial Port is disconnected.")
        End If
    End Sub

    ''' <summary>
    ''' Left, right, forward and backward share bits 2 to 5. PressKey with mask &amp;H43 clears
    ''' those four bits and sets a pattern: left &amp;H18 sets bits 3 and 4, and right &amp;H24 sets
    ''' bits 2 and 5. A release clears all four bits, and the other three horizontal buttons stay
    ''' disabled while one is held.
    ''' </summary>
    Private Sub goLeft(ByVal invert As Boolean, ByVal release As Boolean)
        If release Then
            ReleaseKey(&H43)
            right_button.Enabled = True
            forward_button.Enabled = True
            reverse_button.Enabled = True
        Else
            ' Inverted, left uses the right pattern &H24.
            If invert Then
                PressKey(&H24, &H43)
            Else
                PressKey(&H18, &H43)
            End If
            right_button.Enabled = False
            forward_button.Enabled = False
            reverse_button.Enabled = False
        End If
    End Sub

    Private Sub goRight(ByVal invert As Boolean, ByVal release As Boolean)
        If release Then
            ReleaseKey(&H43)
            left_button.Enabled = True
            forward_button.Enabled = True
            reverse_button.Enabled = True
        Else
            If invert Then
                PressKey(&H18, &H43)
            Else
                PressKey(&H24, &H43)
            End If
            left_button.Enabled = False
            forward_button.Enabled = False
            reverse_button.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Forward is &amp;H28 (bits 3 and 5) and backward is &amp;H14 (bits 2 and 4), with
    ''' invertControls swapping them. For example, with outputs at &amp;H40, forward gives (&amp;H43
    ''' And &amp;H40) Or &amp;H28 = &amp;H68.
    ''' </summary>
    Private Sub goForward(ByVal invert As Boolean, ByVal release As Boolean)
        If release Then
            ReleaseKey(&H43)
            reverse_button.Enabled = True
            right_button.Enabled = True
            left_button.Enabled = True
        Else
            If invert Then
                PressKey(&H14, &H43)
            Else
                PressKey(&H28, &H43)
            End If
            reverse_button.Enabled = False
            right_button.Enabled = False
            left_button.Enabled = False
        End If
    End Sub

    Private Sub goBackward(ByVal invert As Boolean, ByVal release As Boolean)
        If release Then
            ReleaseKey(&H43)
            forward_button.Enabled = True
            right_button.Enabled = True
            left_button.Enabled = True
        Else
            If invert Then
                PressKey(&H28, &H43)
            Else
                PressKey(&H14, &H43)
            End If
            forward_button.Enabled = False
            right_button.Enabled = False
            left_button.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Vertical movement uses bits 0 and 1. PressKey with &amp;H7C clears bits 0, 1 and 7, then
    ''' sets 1, or 2 when inverted. Release clears only the bit that was set: &amp;H7E clears bit 0
    ''' and &amp;H7D clears bit 1, so the horizontal bits survive.
    ''' </summary>
    Private Sub goUp(ByVal invert As Boolean, ByVal release As Boolean)
        If release Then
            If invert Then
                ReleaseKey(&H7D)
            Else
                ReleaseKey(&H7E)
            End If
            descend_button.Enabled = True
        Else
            If invert Then
                PressKey(2, &H7C)
            Else
                PressKey(1, &H7C)
            End If
            descend_button.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Mirrors goUp: sets 2, or 1 when inverted, and releases with the matching mask. Only the
    ''' ascend button is locked while this is held.
    ''' </summary>
    Private Sub goDown(ByVal invert As Boolean, ByVal release As Boolean)

        If release Then
            If invert Then
                ReleaseKey(&H7E)
            Else
                ReleaseKey(&H7D)
            End If
            ascend_button.Enabled = True
        Else
            If invert Then
                PressKey(1, &H7C)
            Else
                PressKey(2, &H7C)
            End If
            ascend_button.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Key auto-repeat reapplies the same pattern, which leaves mega8_outputs unchanged, so the
    ''' tick sends nothing extra.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.A
                goLeft(invertSteering, False)
            Case Keys.D
                goRight(invertSteering, False)
            Case Keys.W
                goForward(invertControls, False)
            Case Keys.S
                goBackward(invertControls, False)
            Case Keys.Q
                goUp(invertControls, False)
            Case Keys.E
                goDown(invertControls, False)
        End Select
    End Sub

    Private Sub Form1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' A release re-enables direction buttons, which stay locked while disconnected.
        If Not SerialPort1.IsOpen Then Exit Sub
        Select Case e.KeyCode
            Case Keys.A
                goLeft(invertSteering, True)
            Case Keys.D
                goRight(invertSteering, True)
            Case Keys.W
                goForward(invertControls, True)
            Case Keys.S
                goBackward(invertControls, True)
            Case Keys.Q
                goUp(invertControls, True)
            Case Keys.E
                goDown(invertControls, True)
        End Select
    End Sub

    ''' <summary>
    ''' Clears every bit outside mask, then ORs in data. For example, &amp;H41 with
    ''' PressKey(&amp;H24, &amp;H43) gives &amp;H43 And &amp;H41 = &amp;H41, then Or &amp;H24 =
    ''' &amp;H65.
    ''' </summary>
    Private Sub PressKey(ByVal data As Byte, ByVal mask As Byte)
        mega8_outputs = mask And mega8_outputs 'flush current PIN-data with zeros
        mega8_outputs = data Or mega8_outputs 'add new PIN-data
    End Sub

    ''' <summary>
    ''' Keeps only the mask bits. For example, &amp;H65 with &amp;H43 gives &amp;H41.
    ''' </summary>
    Private Sub ReleaseKey(ByVal mask As Byte)
        mega8_outputs = mask And mega8_outputs 'Mask out given PIN-bit by "ANDing" it with the current state 
        'and then flushing masked data with zeros.
    End Sub

    ''' <summary>
    ''' Sends at most two frames per tick: &amp;HDD plus the outputs when they changed, and &amp;HFF
    ''' plus the duty when pwm_ready is set.
    ''' </summary>
    Private Sub output_update_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles output_update.Tick

        If SerialPort1.IsOpen = True Then
            Try
                If mega8_outputs <> old_mega8_outputs Then
                    uart_out(0) = &HDD
                    uart_out(1) = mega8_outputs
                    SerialPort1.Write(uart_out, 0, 2)
                    ' Recorded only after Write returns. A failed Write skips this line and
                    ' disconnects, and the next Connect resets the vehicle.
                    old_mega8_outputs = mega8_outputs
                End If
                If pwm_ready Then
                    ' Cleared before the write, so a write that throws leaves it cleared.
                    ' Reconnecting runs reset, which sets it again.
                    pwm_ready = False
                    uart_out(0) = &HFF
                    uart_out(1) = pwm_duty
                    SerialPort1.Write(uart_out, 0, 2)
                End If
            Catch ex As TimeoutException
                ' disconnect stops the timer, so no tick opens another box behind this one.
                disconnect()
                MessageBox.Show("The connection timed out. Check hardware connection to device or select a different port.")
            Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is InvalidOperationException
                disconnect()
                MessageBox.Show("Serial Port is disconnected.")
            End Try
        Else
            ' A port found closed takes the same stop-then-report path as the catch blocks.
            disconnect()
            MessageBox.Show("Serial Port is disconnected.")
        End If

    End Sub


    ''' <summary>
    ''' The checkbox owns bit 6. Checked ORs in &amp;H40; unchecked ANDs with &amp;H3F, which also
    ''' clears bit 7. For example, &amp;H68 becomes &amp;H28.
    ''' </summary>
    Private Sub LED_checkbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LED_checkbox.CheckedChanged
        If Not LED_checkbox.Checked Then
            LED_stat = False
            mega8_outputs = &H3F And mega8_outputs
        Else
            LED_stat = True
            mega8_outputs = &H40 Or mega8_outputs
        End If
    End Sub

    ''' <summary>
    ''' Each MouseDown handler presses through the same helper as its key, and the matching MouseUp
    ''' releases it.
    ''' </summary>
    Private Sub ascend_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ascend_button.MouseDown
        goUp(invertControls, False)
    End Sub

    Private Sub descend_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles descend_button.MouseDown
        goDown(invertControls, False)
    End Sub

    Private Sub forward_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles forward_button.MouseDown
        goForward(invertControls, False)
    End Sub

    Private Sub reverse_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles reverse_button.MouseDown
        goBackward(invertControls, False)
    End Sub

    Private Sub left_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles left_button.MouseDown
        goLeft(invertSteering, False)
    End Sub

    Private Sub right_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles right_button.MouseDown
        goRight(invertSteering, False)
    End Sub

    ''' <summary>
    ''' Releasing re-enables the buttons that the press disabled.
    ''' </summary>
    Private Sub ascend_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ascend_button.MouseUp
        goUp(invertControls, True)
    End Sub

    Private Sub descend_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles descend_button.MouseUp
        goDown(invertControls, True)
    End Sub

    Private Sub forward_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles forward_button.MouseUp
        goForward(invertControls, True)
    End Sub

    Private Sub reverse_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles reverse_button.MouseUp
        goBackward(invertControls, True)
    End Sub

    Private Sub left_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles left_button.MouseUp
        goLeft(invertSteering, True)
    End Sub

    Private Sub right_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles right_button.MouseUp
        goRight(invertSteering, True)
    End Sub

    ''' <summary>
    ''' Each step adds four times the new step number, so duty is 8 + 2·n·(n+1). Steps 1, 2 and 3
    ''' give 12, 20 and 32, and step 9 gives 188. At step 9 a click changes nothing but still
    ''' resends the duty.
    ''' </summary>
    Private Sub pwm_up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pwm_up.Click
        If dutycnt < 9 Then
            dutycnt = dutycnt + 1
            pwm_duty = pwm_duty + (dutycnt * 4)
        End If
        pwm_indicator.Value = dutycnt + 1

        pwm_ready = True
    End Sub

    ''' <summary>
    ''' Subtracts four times the current step before lowering it, exactly undoing pwm_up. For
    ''' example, step 2 goes from 20 back to 12, and at step 0 the duty stays 8.
    ''' </summary>
    Private Sub pwm_down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pwm_down.Click
        If (dutycnt > 0) Then
            pwm_duty = pwm_duty - (dutycnt * 4)
            dutycnt = dutycnt - 1
        End If
        pwm_indicator.Value = dutycnt + 1

        pwm_ready = True
    End Sub

    ''' <summary>
    ''' Only later presses use the new flag.
    ''' </summary>
    Private Sub SteeringInvertCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SteeringInvertCheck.CheckedChanged
        invertSteering = SteeringInvertCheck.Checked
    End Sub

    Private Sub ControlInvertCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlInvertCheck.CheckedChanged
        invertControls = ControlInvertCheck.Checked
    End Sub
End Class
