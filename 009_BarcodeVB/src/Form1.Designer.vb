<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Private WithEvents listView1 As System.Windows.Forms.ListView
    Private WithEvents columnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeader3 As System.Windows.Forms.ColumnHeader
    Private WithEvents chkRaw As System.Windows.Forms.CheckBox
    Private WithEvents chkVibrator As System.Windows.Forms.CheckBox
    Private WithEvents chkSound As System.Windows.Forms.CheckBox
    Private WithEvents cbxLeaveLightOn As System.Windows.Forms.ComboBox
    Private WithEvents cbxLightMode As System.Windows.Forms.ComboBox
    Private WithEvents btnClear As System.Windows.Forms.Button
    Private WithEvents btnStop As System.Windows.Forms.Button
    Private WithEvents btnStart As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.listView1 = New System.Windows.Forms.ListView()
        Me.columnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.chkRaw = New System.Windows.Forms.CheckBox()
        Me.chkVibrator = New System.Windows.Forms.CheckBox()
        Me.chkSound = New System.Windows.Forms.CheckBox()
        Me.cbxLeaveLightOn = New System.Windows.Forms.ComboBox()
        Me.cbxLightMode = New System.Windows.Forms.ComboBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'listView1
        '
        Me.listView1.Columns.Add(Me.columnHeader1)
        Me.listView1.Columns.Add(Me.columnHeader2)
        Me.listView1.Columns.Add(Me.columnHeader3)
        Me.listView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.listView1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.listView1.Location = New System.Drawing.Point(0, 0)
        Me.listView1.Name = "listView1"
        Me.listView1.Size = New System.Drawing.Size(240, 157)
        Me.listView1.TabIndex = 1
        Me.listView1.View = System.Windows.Forms.View.Details
        '
        'columnHeader1
        '
        Me.columnHeader1.Text = "#"
        Me.columnHeader1.Width = 29
        '
        'columnHeader2
        '
        Me.columnHeader2.Text = "Value"
        Me.columnHeader2.Width = 116
        '
        'columnHeader3
        '
        Me.columnHeader3.Text = "TypeName"
        Me.columnHeader3.Width = 86
        '
        'chkRaw
        '
        Me.chkRaw.Location = New System.Drawing.Point(3, 163)
        Me.chkRaw.Name = "chkRaw"
        Me.chkRaw.Size = New System.Drawing.Size(88, 20)
        Me.chkRaw.TabIndex = 11
        Me.chkRaw.Text = "RAW data"
        '
        'chkVibrator
        '
        Me.chkVibrator.Checked = True
        Me.chkVibrator.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVibrator.Location = New System.Drawing.Point(159, 163)
        Me.chkVibrator.Name = "chkVibrator"
        Me.chkVibrator.Size = New System.Drawing.Size(76, 20)
        Me.chkVibrator.TabIndex = 10
        Me.chkVibrator.Text = "Vibrator"
        '
        'chkSound
        '
        Me.chkSound.Checked = True
        Me.chkSound.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSound.Location = New System.Drawing.Point(91, 163)
        Me.chkSound.Name = "chkSound"
        Me.chkSound.Size = New System.Drawing.Size(67, 20)
        Me.chkSound.TabIndex = 9
        Me.chkSound.Text = "Sound"
        '
        'cbxLeaveLightOn
        '
        Me.cbxLeaveLightOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLeaveLightOn.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.cbxLeaveLightOn.Location = New System.Drawing.Point(5, 214)
        Me.cbxLeaveLightOn.Name = "cbxLeaveLightOn"
        Me.cbxLeaveLightOn.Size = New System.Drawing.Size(232, 19)
        Me.cbxLeaveLightOn.TabIndex = 16
        '
        'cbxLightMode
        '
        Me.cbxLightMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLightMode.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.cbxLightMode.Location = New System.Drawing.Point(5, 189)
        Me.cbxLightMode.Name = "cbxLightMode"
        Me.cbxLightMode.Size = New System.Drawing.Size(232, 19)
        Me.cbxLightMode.TabIndex = 15
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(160, 239)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 26)
        Me.btnClear.TabIndex = 14
        Me.btnClear.Text = "Clear"
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(81, 239)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 26)
        Me.btnStop.TabIndex = 13
        Me.btnStop.Text = "Stop"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(3, 239)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 26)
        Me.btnStart.TabIndex = 12
        Me.btnStart.Text = "Start"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 275)
        Me.Controls.Add(Me.cbxLeaveLightOn)
        Me.Controls.Add(Me.cbxLightMode)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.chkRaw)
        Me.Controls.Add(Me.chkVibrator)
        Me.Controls.Add(Me.chkSound)
        Me.Controls.Add(Me.listView1)
        Me.Menu = Me.mainMenu1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
