<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.connect_button = New System.Windows.Forms.Button()
        Me.disconnect_button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.COMportNameBox = New System.Windows.Forms.TextBox()
        Me.timeout_box = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.output_update = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ControlInvertCheck = New System.Windows.Forms.CheckBox()
        Me.SteeringInvertCheck = New System.Windows.Forms.CheckBox()
        Me.forward_button = New System.Windows.Forms.Button()
        Me.descend_button = New System.Windows.Forms.Button()
        Me.reverse_button = New System.Windows.Forms.Button()
        Me.left_button = New System.Windows.Forms.Button()
        Me.right_button = New System.Windows.Forms.Button()
        Me.ascend_button = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.pwm_up = New System.Windows.Forms.Button()
        Me.pwm_down = New System.Windows.Forms.Button()
        Me.pwm_indicator = New System.Windows.Forms.ProgressBar()
        Me.LED_checkbox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'connect_button
        '
        Me.connect_button.Location = New System.Drawing.Point(27, 19)
        Me.connect_button.Name = "connect_button"
        Me.connect_button.Size = New System.Drawing.Size(75, 23)
        Me.connect_button.TabIndex = 0
        Me.connect_button.Text = "Connect"
        Me.connect_button.UseVisualStyleBackColor = True
        '
        'disconnect_button
        '
        Me.disconnect_button.Location = New System.Drawing.Point(27, 48)
        Me.disconnect_button.Name = "disconnect_button"
        Me.disconnect_button.Size = New System.Drawing.Size(75, 23)
        Me.disconnect_button.TabIndex = 1
        Me.disconnect_button.Text = "Disconnect"
        Me.disconnect_button.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.COMportNameBox)
        Me.GroupBox1.Controls.Add(Me.timeout_box)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.disconnect_button)
        Me.GroupBox1.Controls.Add(Me.connect_button)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(129, 154)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Communications"
        '
        'COMportNameBox
        '
        Me.COMportNameBox.Location = New System.Drawing.Point(14, 94)
        Me.COMportNameBox.Name = "COMportNameBox"
        Me.COMportNameBox.Size = New System.Drawing.Size(100, 20)
        Me.COMportNameBox.TabIndex = 32
        Me.COMportNameBox.Text = "COM1"
        '
        'timeout_box
        '
        Me.timeout_box.AutoSize = True
        Me.timeout_box.Checked = True
        Me.timeout_box.CheckState = System.Windows.Forms.CheckState.Checked
        Me.timeout_box.Location = New System.Drawing.Point(14, 126)
        Me.timeout_box.Name = "timeout_box"
        Me.timeout_box.Size = New System.Drawing.Size(100, 17)
        Me.timeout_box.TabIndex = 31
        Me.timeout_box.Text = "Enable Timeout"
        Me.timeout_box.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Enter COM Port name:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(97, 329)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(139, 13)
        Me.LinkLabel1.TabIndex = 4
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Jon Sample 2012 - Samplemaker"
        '
        'output_update
        '
        Me.output_update.Interval = 50
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ControlInvertCheck)
        Me.GroupBox3.Controls.Add(Me.SteeringInvertCheck)
        Me.GroupBox3.Controls.Add(Me.forward_button)
        Me.GroupBox3.Controls.Add(Me.descend_button)
        Me.GroupBox3.Controls.Add(Me.reverse_button)
        Me.GroupBox3.Controls.Add(Me.left_button)
        Me.GroupBox3.Controls.Add(Me.right_button)
        Me.GroupBox3.Controls.Add(Me.ascend_button)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 183)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(305, 143)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Controls"
        '
        'ControlInvertCheck
        '
        Me.ControlInvertCheck.AutoSize = True
        Me.ControlInvertCheck.Location = New System.Drawing.Point(156, 102)
        Me.ControlInvertCheck.Name = "ControlInvertCheck"
        Me.ControlInvertCheck.Size = New System.Drawing.Size(94, 17)
        Me.ControlInvertCheck.TabIndex = 23
        Me.ControlInvertCheck.Text = "Invert Controls"
        Me.ControlInvertCheck.UseVisualStyleBackColor = True
        '
        'SteeringInvertCheck
        '
        Me.SteeringInvertCheck.AutoSize = True
        Me.SteeringInvertCheck.Location = New System.Drawing.Point(55, 102)
        Me.SteeringInvertCheck.Name = "SteeringInvertCheck"
        Me.SteeringInvertCheck.Size = New System.Drawing.Size(95, 17)
        Me.SteeringInvertCheck.TabIndex = 22
        Me.SteeringInvertCheck.Text = "Invert Steering"
        Me.SteeringInvertCheck.UseVisualStyleBackColor = True
        '
        'forward_button
        '
        Me.forward_button.Enabled = False
        Me.forward_button.Location = New System.Drawing.Point(73, 28)
        Me.forward_button.Name = "forward_button"
        Me.forward_button.Size = New System.Drawing.Size(55, 23)
        Me.forward_button.TabIndex = 16
        Me.forward_button.Text = "Forward"
        Me.forward_button.UseVisualStyleBackColor = True
        '
        'descend_button
        '
        Me.descend_button.Enabled = False
        Me.descend_button.Location = New System.Drawing.Point(218, 57)
        Me.descend_button.Name = "descend_button"
        Me.descend_button.Size = New System.Drawing.Size(75, 23)
        Me.descend_button.TabIndex = 21
        Me.descend_button.Text = "Descend"
        Me.descend_button.UseVisualStyleBackColor = True
        '
        'reverse_button
        '
        Me.reverse_button.Enabled = False
        Me.reverse_button.Location = New System.Drawing.Point(73, 57)
        Me.reverse_button.Name = "reverse_button"
        Me.reverse_button.Size = New System.Drawing.Size(55, 23)
        Me.reverse_button.TabIndex = 17
        Me.reverse_button.Text = "Reverse"
        Me.reverse_button.UseVisualStyleBackColor = True
        '
        'left_button
        '
        Me.left_button.Enabled = False
        Me.left_button.Location = New System.Drawing.Point(12, 45)
        Me.left_button.Name = "left_button"
        Me.left_button.Size = New System.Drawing.Size(55, 23)
        Me.left_button.TabIndex = 18
        Me.left_button.Text = "Left"
        Me.left_button.UseVisualStyleBackColor = True
        '
        'right_button
        '
        Me.right_button.Enabled = False
        Me.right_button.Location = New System.Drawing.Point(134, 45)
        Me.right_button.Name = "right_button"
        Me.right_button.Size = New System.Drawing.Size(55, 23)
        Me.right_button.TabIndex = 19
        Me.right_button.Text = "Right"
        Me.right_button.UseVisualStyleBackColor = True
        '
        'ascend_button
        '
        Me.ascend_button.Enabled = False
        Me.ascend_button.Location = New System.Drawing.Point(218, 28)
        Me.ascend_button.Name = "ascend_button"
        Me.ascend_button.Size = New System.Drawing.Size(75, 23)
        Me.ascend_button.TabIndex = 20
        Me.ascend_button.Text = "Ascend"
        Me.ascend_button.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.pwm_up)
        Me.GroupBox4.Controls.Add(Me.pwm_down)
        Me.GroupBox4.Controls.Add(Me.pwm_indicator)
        Me.GroupBox4.Controls.Add(Me.LED_checkbox)
        Me.GroupBox4.Location = New System.Drawing.Point(147, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(171, 154)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Light Control"
        '
        'pwm_up
        '
        Me.pwm_up.Enabled = False
        Me.pwm_up.Location = New System.Drawing.Point(18, 91)
        Me.pwm_up.Name = "pwm_up"
        Me.pwm_up.Size = New System.Drawing.Size(128, 23)
        Me.pwm_up.TabIndex = 25
        Me.pwm_up.Text = "Brighter"
        Me.pwm_up.UseVisualStyleBackColor = True
        '
        'pwm_down
        '
        Me.pwm_down.Enabled = False
        Me.pwm_down.Location = New System.Drawing.Point(18, 120)
        Me.pwm_down.Name = "pwm_down"
        Me.pwm_down.Size = New System.Drawing.Size(128, 23)
        Me.pwm_down.TabIndex = 24
        Me.pwm_down.Text = "Dimmer"
        Me.pwm_down.UseVisualStyleBackColor = True
        '
        'pwm_indicator
        '
        Me.pwm_indicator.BackColor = System.Drawing.SystemColors.Control
        Me.pwm_indicator.Enabled = False
        Me.pwm_indicator.Location = New System.Drawing.Point(18, 48)
        Me.pwm_indicator.Maximum = 10
        Me.pwm_indicator.Name = "pwm_indicator"
        Me.pwm_indicator.Size = New System.Drawing.Size(128, 23)
        Me.pwm_indicator.Step = 1
        Me.pwm_indicator.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pwm_indicator.TabIndex = 23
        Me.pwm_indicator.Value = 1
        '
        'LED_checkbox
        '
        Me.LED_checkbox.AutoSize = True
        Me.LED_checkbox.Enabled = False
        Me.LED_checkbox.Location = New System.Drawing.Point(53, 25)
        Me.LED_checkbox.Name = "LED_checkbox"
        Me.LED_checkbox.Size = New System.Drawing.Size(63, 17)
        Me.LED_checkbox.TabIndex = 15
        Me.LED_checkbox.Text = "Lighting"
        Me.LED_checkbox.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 352)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(349, 390)
        Me.Name = "Form1"
        Me.Text = "ROV Control Center"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents connect_button As System.Windows.Forms.Button
    Friend WithEvents disconnect_button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents output_update As System.Windows.Forms.Timer
    Friend WithEvents timeout_box As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents forward_button As System.Windows.Forms.Button
    Friend WithEvents descend_button As System.Windows.Forms.Button
    Friend WithEvents reverse_button As System.Windows.Forms.Button
    Friend WithEvents left_button As System.Windows.Forms.Button
    Friend WithEvents right_button As System.Windows.Forms.Button
    Friend WithEvents ascend_button As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents pwm_up As System.Windows.Forms.Button
    Friend WithEvents pwm_down As System.Windows.Forms.Button
    Friend WithEvents pwm_indicator As System.Windows.Forms.ProgressBar
    Friend WithEvents LED_checkbox As System.Windows.Forms.CheckBox
    Friend WithEvents COMportNameBox As System.Windows.Forms.TextBox
    Friend WithEvents ControlInvertCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SteeringInvertCheck As System.Windows.Forms.CheckBox

End Class
