Imports System
Namespace SystemService_VB
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class Form1
		''' <summary>
		''' Required designer variable.
		''' </summary>
		Private components As System.ComponentModel.IContainer = Nothing

		Private mainMenu1 As System.Windows.Forms.MainMenu
        Private WithEvents panel1 As System.Windows.Forms.Panel
        Private WithEvents cbxKeypadStatus As System.Windows.Forms.ComboBox
        Private WithEvents label10 As System.Windows.Forms.Label
        Private WithEvents btnHWOptions As System.Windows.Forms.Button
        Private WithEvents btnEnterSuspendState As System.Windows.Forms.Button
        Private WithEvents btnSoftReset As System.Windows.Forms.Button
        Private WithEvents label8 As System.Windows.Forms.Label
        Private WithEvents label9 As System.Windows.Forms.Label
        Private WithEvents nudBacklightBrightness As System.Windows.Forms.NumericUpDown
        Private WithEvents label4 As System.Windows.Forms.Label
        Private WithEvents label5 As System.Windows.Forms.Label
        Private WithEvents label7 As System.Windows.Forms.Label
        Private WithEvents nudTurnOffBacklight As System.Windows.Forms.NumericUpDown
        Private WithEvents label6 As System.Windows.Forms.Label
        Private WithEvents label3 As System.Windows.Forms.Label
        Private WithEvents label2 As System.Windows.Forms.Label
        Private WithEvents nudTurnOffDevice As System.Windows.Forms.NumericUpDown
        Private WithEvents cbxMode As System.Windows.Forms.ComboBox
        Private WithEvents chkFlashLight As System.Windows.Forms.CheckBox
        Private WithEvents chkVibrator As System.Windows.Forms.CheckBox
        Private WithEvents chkBluetooth As System.Windows.Forms.CheckBox
        Private WithEvents chkWiFi As System.Windows.Forms.CheckBox
        Private WithEvents tbxDeviceID As System.Windows.Forms.TextBox
		Private WithEvents label1 As System.Windows.Forms.Label
		''' <summary>
		''' Clean up any resources being used.
		''' </summary>
		''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		<System.Diagnostics.DebuggerNonUserCode()> _
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso (components IsNot Nothing) Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		#Region "Windows Form Designer generated code"

		''' <summary>
		''' Required method for Designer support - do not modify
		''' the contents of this method with the code editor.
		''' </summary>
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
            Me.mainMenu1 = New System.Windows.Forms.MainMenu()
            Me.panel1 = New System.Windows.Forms.Panel()
            Me.cbxKeypadStatus = New System.Windows.Forms.ComboBox()
            Me.label10 = New System.Windows.Forms.Label()
            Me.btnHWOptions = New System.Windows.Forms.Button()
            Me.btnEnterSuspendState = New System.Windows.Forms.Button()
            Me.btnSoftReset = New System.Windows.Forms.Button()
            Me.label8 = New System.Windows.Forms.Label()
            Me.label9 = New System.Windows.Forms.Label()
            Me.nudBacklightBrightness = New System.Windows.Forms.NumericUpDown()
            Me.label4 = New System.Windows.Forms.Label()
            Me.label5 = New System.Windows.Forms.Label()
            Me.label7 = New System.Windows.Forms.Label()
            Me.nudTurnOffBacklight = New System.Windows.Forms.NumericUpDown()
            Me.label6 = New System.Windows.Forms.Label()
            Me.label3 = New System.Windows.Forms.Label()
            Me.label2 = New System.Windows.Forms.Label()
            Me.nudTurnOffDevice = New System.Windows.Forms.NumericUpDown()
            Me.cbxMode = New System.Windows.Forms.ComboBox()
            Me.chkFlashLight = New System.Windows.Forms.CheckBox()
            Me.chkVibrator = New System.Windows.Forms.CheckBox()
            Me.chkBluetooth = New System.Windows.Forms.CheckBox()
            Me.chkWiFi = New System.Windows.Forms.CheckBox()
            Me.tbxDeviceID = New System.Windows.Forms.TextBox()
            Me.label1 = New System.Windows.Forms.Label()
            Me.panel1.SuspendLayout()
            Me.SuspendLayout()
            '
            'panel1
            '
            Me.panel1.Controls.Add(Me.cbxKeypadStatus)
            Me.panel1.Controls.Add(Me.label10)
            Me.panel1.Controls.Add(Me.btnHWOptions)
            Me.panel1.Controls.Add(Me.btnEnterSuspendState)
            Me.panel1.Controls.Add(Me.btnSoftReset)
            Me.panel1.Controls.Add(Me.label8)
            Me.panel1.Controls.Add(Me.label9)
            Me.panel1.Controls.Add(Me.nudBacklightBrightness)
            Me.panel1.Controls.Add(Me.label4)
            Me.panel1.Controls.Add(Me.label5)
            Me.panel1.Controls.Add(Me.label7)
            Me.panel1.Controls.Add(Me.nudTurnOffBacklight)
            Me.panel1.Controls.Add(Me.label6)
            Me.panel1.Controls.Add(Me.label3)
            Me.panel1.Controls.Add(Me.label2)
            Me.panel1.Controls.Add(Me.nudTurnOffDevice)
            Me.panel1.Controls.Add(Me.cbxMode)
            Me.panel1.Controls.Add(Me.chkFlashLight)
            Me.panel1.Controls.Add(Me.chkVibrator)
            Me.panel1.Controls.Add(Me.chkBluetooth)
            Me.panel1.Controls.Add(Me.chkWiFi)
            Me.panel1.Controls.Add(Me.tbxDeviceID)
            Me.panel1.Controls.Add(Me.label1)
            Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.panel1.Location = New System.Drawing.Point(0, 0)
            Me.panel1.Name = "panel1"
            Me.panel1.Size = New System.Drawing.Size(242, 274)
            '
            'cbxKeypadStatus
            '
            Me.cbxKeypadStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cbxKeypadStatus.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.cbxKeypadStatus.Items.Add("Lower case")
            Me.cbxKeypadStatus.Items.Add("Numeric")
            Me.cbxKeypadStatus.Items.Add("Upper case")
            Me.cbxKeypadStatus.Location = New System.Drawing.Point(122, 196)
            Me.cbxKeypadStatus.Name = "cbxKeypadStatus"
            Me.cbxKeypadStatus.Size = New System.Drawing.Size(101, 19)
            Me.cbxKeypadStatus.TabIndex = 47
            '
            'label10
            '
            Me.label10.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label10.Location = New System.Drawing.Point(20, 199)
            Me.label10.Name = "label10"
            Me.label10.Size = New System.Drawing.Size(97, 14)
            Me.label10.Text = "HW keypad status"
            '
            'btnHWOptions
            '
            Me.btnHWOptions.Location = New System.Drawing.Point(6, 244)
            Me.btnHWOptions.Name = "btnHWOptions"
            Me.btnHWOptions.Size = New System.Drawing.Size(225, 22)
            Me.btnHWOptions.TabIndex = 44
            Me.btnHWOptions.Text = "Get HW option status"
            '
            'btnEnterSuspendState
            '
            Me.btnEnterSuspendState.Location = New System.Drawing.Point(103, 219)
            Me.btnEnterSuspendState.Name = "btnEnterSuspendState"
            Me.btnEnterSuspendState.Size = New System.Drawing.Size(128, 22)
            Me.btnEnterSuspendState.TabIndex = 43
            Me.btnEnterSuspendState.Text = "Enter suspend state"
            '
            'btnSoftReset
            '
            Me.btnSoftReset.Location = New System.Drawing.Point(6, 219)
            Me.btnSoftReset.Name = "btnSoftReset"
            Me.btnSoftReset.Size = New System.Drawing.Size(94, 22)
            Me.btnSoftReset.TabIndex = 42
            Me.btnSoftReset.Text = "Do soft reset"
            '
            'label8
            '
            Me.label8.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label8.Location = New System.Drawing.Point(44, 166)
            Me.label8.Name = "label8"
            Me.label8.Size = New System.Drawing.Size(73, 27)
            Me.label8.Text = "set  backlight brightness"
            '
            'label9
            '
            Me.label9.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label9.Location = New System.Drawing.Point(187, 173)
            Me.label9.Name = "label9"
            Me.label9.Size = New System.Drawing.Size(46, 14)
            Me.label9.Text = "(0~100)"
            '
            'nudBacklightBrightness
            '
            Me.nudBacklightBrightness.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.nudBacklightBrightness.Location = New System.Drawing.Point(122, 169)
            Me.nudBacklightBrightness.Name = "nudBacklightBrightness"
            Me.nudBacklightBrightness.Size = New System.Drawing.Size(64, 20)
            Me.nudBacklightBrightness.TabIndex = 39
            '
            'label4
            '
            Me.label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label4.Location = New System.Drawing.Point(14, 147)
            Me.label4.Name = "label4"
            Me.label4.Size = New System.Drawing.Size(105, 14)
            Me.label4.Text = "if idle for more than"
            '
            'label5
            '
            Me.label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label5.Location = New System.Drawing.Point(187, 140)
            Me.label5.Name = "label5"
            Me.label5.Size = New System.Drawing.Size(46, 14)
            Me.label5.Text = "seconds"
            '
            'label7
            '
            Me.label7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label7.Location = New System.Drawing.Point(13, 133)
            Me.label7.Name = "label7"
            Me.label7.Size = New System.Drawing.Size(91, 14)
            Me.label7.Text = "turn off backlight"
            '
            'nudTurnOffBacklight
            '
            Me.nudTurnOffBacklight.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.nudTurnOffBacklight.Location = New System.Drawing.Point(122, 137)
            Me.nudTurnOffBacklight.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
            Me.nudTurnOffBacklight.Name = "nudTurnOffBacklight"
            Me.nudTurnOffBacklight.Size = New System.Drawing.Size(64, 20)
            Me.nudTurnOffBacklight.TabIndex = 31
            '
            'label6
            '
            Me.label6.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label6.Location = New System.Drawing.Point(14, 114)
            Me.label6.Name = "label6"
            Me.label6.Size = New System.Drawing.Size(105, 14)
            Me.label6.Text = "if idle for more than"
            '
            'label3
            '
            Me.label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label3.Location = New System.Drawing.Point(187, 108)
            Me.label3.Name = "label3"
            Me.label3.Size = New System.Drawing.Size(46, 14)
            Me.label3.Text = "seconds"
            '
            'label2
            '
            Me.label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label2.Location = New System.Drawing.Point(13, 100)
            Me.label2.Name = "label2"
            Me.label2.Size = New System.Drawing.Size(78, 14)
            Me.label2.Text = "turn off device"
            '
            'nudTurnOffDevice
            '
            Me.nudTurnOffDevice.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.nudTurnOffDevice.Location = New System.Drawing.Point(122, 105)
            Me.nudTurnOffDevice.Maximum = New Decimal(New Integer() {1800, 0, 0, 0})
            Me.nudTurnOffDevice.Name = "nudTurnOffDevice"
            Me.nudTurnOffDevice.Size = New System.Drawing.Size(64, 20)
            Me.nudTurnOffDevice.TabIndex = 10
            '
            'cbxMode
            '
            Me.cbxMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cbxMode.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.cbxMode.Items.Add("On battery powr,")
            Me.cbxMode.Items.Add("On external power,")
            Me.cbxMode.Location = New System.Drawing.Point(11, 79)
            Me.cbxMode.Name = "cbxMode"
            Me.cbxMode.Size = New System.Drawing.Size(223, 19)
            Me.cbxMode.TabIndex = 9
            '
            'chkFlashLight
            '
            Me.chkFlashLight.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.chkFlashLight.Location = New System.Drawing.Point(16, 52)
            Me.chkFlashLight.Name = "chkFlashLight"
            Me.chkFlashLight.Size = New System.Drawing.Size(85, 21)
            Me.chkFlashLight.TabIndex = 8
            Me.chkFlashLight.Text = "FlashLight"
            '
            'chkVibrator
            '
            Me.chkVibrator.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.chkVibrator.Location = New System.Drawing.Point(161, 31)
            Me.chkVibrator.Name = "chkVibrator"
            Me.chkVibrator.Size = New System.Drawing.Size(70, 21)
            Me.chkVibrator.TabIndex = 7
            Me.chkVibrator.Text = "Vibrator"
            '
            'chkBluetooth
            '
            Me.chkBluetooth.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.chkBluetooth.Location = New System.Drawing.Point(80, 31)
            Me.chkBluetooth.Name = "chkBluetooth"
            Me.chkBluetooth.Size = New System.Drawing.Size(78, 21)
            Me.chkBluetooth.TabIndex = 6
            Me.chkBluetooth.Text = "Bluetooth"
            '
            'chkWiFi
            '
            Me.chkWiFi.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.chkWiFi.Location = New System.Drawing.Point(16, 31)
            Me.chkWiFi.Name = "chkWiFi"
            Me.chkWiFi.Size = New System.Drawing.Size(51, 21)
            Me.chkWiFi.TabIndex = 5
            Me.chkWiFi.Text = "WiFi"
            '
            'tbxDeviceID
            '
            Me.tbxDeviceID.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.tbxDeviceID.Location = New System.Drawing.Point(68, 6)
            Me.tbxDeviceID.Name = "tbxDeviceID"
            Me.tbxDeviceID.ReadOnly = True
            Me.tbxDeviceID.Size = New System.Drawing.Size(127, 19)
            Me.tbxDeviceID.TabIndex = 3
            '
            'label1
            '
            Me.label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
            Me.label1.Location = New System.Drawing.Point(14, 9)
            Me.label1.Name = "label1"
            Me.label1.Size = New System.Drawing.Size(48, 14)
            Me.label1.Text = "DeviceID"
            '
            'Form1
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(242, 274)
            Me.Controls.Add(Me.panel1)
            Me.Menu = Me.mainMenu1
            Me.Name = "Form1"
            Me.Text = "Form1"
            Me.panel1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        #End Region

	End Class
End Namespace
