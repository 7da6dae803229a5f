<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbxAction = New System.Windows.Forms.ComboBox()
        Me.chkUSER = New System.Windows.Forms.CheckBox()
        Me.chkTID = New System.Windows.Forms.CheckBox()
        Me.chkEPC = New System.Windows.Forms.CheckBox()
        Me.chkAccessPassword = New System.Windows.Forms.CheckBox()
        Me.chkKillPassword = New System.Windows.Forms.CheckBox()
        Me.btnAction = New System.Windows.Forms.Button()
        Me.tbxAccessPassword = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.label1 = New System.Windows.Forms.Label()
        Me.tbxTargetTag = New System.Windows.Forms.TextBox()
        Me.listBox1 = New System.Windows.Forms.ListBox()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'label2
        '
        Me.label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label2.Location = New System.Drawing.Point(18, 211)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(49, 15)
        Me.label2.Text = "Action :"
        '
        'cbxAction
        '
        Me.cbxAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAction.Location = New System.Drawing.Point(68, 207)
        Me.cbxAction.Name = "cbxAction"
        Me.cbxAction.Size = New System.Drawing.Size(160, 23)
        Me.cbxAction.TabIndex = 35
        '
        'chkUSER
        '
        Me.chkUSER.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkUSER.Location = New System.Drawing.Point(169, 176)
        Me.chkUSER.Name = "chkUSER"
        Me.chkUSER.Size = New System.Drawing.Size(58, 19)
        Me.chkUSER.TabIndex = 34
        Me.chkUSER.Text = "USER"
        '
        'chkTID
        '
        Me.chkTID.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkTID.Location = New System.Drawing.Point(95, 176)
        Me.chkTID.Name = "chkTID"
        Me.chkTID.Size = New System.Drawing.Size(52, 19)
        Me.chkTID.TabIndex = 33
        Me.chkTID.Text = "TID"
        '
        'chkEPC
        '
        Me.chkEPC.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkEPC.Location = New System.Drawing.Point(14, 175)
        Me.chkEPC.Name = "chkEPC"
        Me.chkEPC.Size = New System.Drawing.Size(52, 19)
        Me.chkEPC.TabIndex = 32
        Me.chkEPC.Text = "EPC"
        '
        'chkAccessPassword
        '
        Me.chkAccessPassword.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkAccessPassword.Location = New System.Drawing.Point(119, 151)
        Me.chkAccessPassword.Name = "chkAccessPassword"
        Me.chkAccessPassword.Size = New System.Drawing.Size(117, 19)
        Me.chkAccessPassword.TabIndex = 31
        Me.chkAccessPassword.Text = "Access Password"
        '
        'chkKillPassword
        '
        Me.chkKillPassword.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.chkKillPassword.Location = New System.Drawing.Point(14, 151)
        Me.chkKillPassword.Name = "chkKillPassword"
        Me.chkKillPassword.Size = New System.Drawing.Size(103, 19)
        Me.chkKillPassword.TabIndex = 30
        Me.chkKillPassword.Text = "Kill Password"
        '
        'btnAction
        '
        Me.btnAction.Location = New System.Drawing.Point(10, 234)
        Me.btnAction.Name = "btnAction"
        Me.btnAction.Size = New System.Drawing.Size(218, 33)
        Me.btnAction.TabIndex = 29
        Me.btnAction.Text = "Action"
        '
        'tbxAccessPassword
        '
        Me.tbxAccessPassword.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxAccessPassword.Location = New System.Drawing.Point(83, 119)
        Me.tbxAccessPassword.MaxLength = 8
        Me.tbxAccessPassword.Name = "tbxAccessPassword"
        Me.tbxAccessPassword.Size = New System.Drawing.Size(145, 19)
        Me.tbxAccessPassword.TabIndex = 24
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label4.Location = New System.Drawing.Point(9, 120)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(69, 15)
        Me.label4.Text = "Access Pwd :"
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.label2)
        Me.panel1.Controls.Add(Me.cbxAction)
        Me.panel1.Controls.Add(Me.chkUSER)
        Me.panel1.Controls.Add(Me.chkTID)
        Me.panel1.Controls.Add(Me.chkEPC)
        Me.panel1.Controls.Add(Me.chkAccessPassword)
        Me.panel1.Controls.Add(Me.chkKillPassword)
        Me.panel1.Controls.Add(Me.btnAction)
        Me.panel1.Controls.Add(Me.tbxAccessPassword)
        Me.panel1.Controls.Add(Me.label4)
        Me.panel1.Controls.Add(Me.label1)
        Me.panel1.Controls.Add(Me.tbxTargetTag)
        Me.panel1.Controls.Add(Me.listBox1)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 0)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(238, 273)
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label1.Location = New System.Drawing.Point(13, 99)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(67, 15)
        Me.label1.Text = "Target Tag :"
        '
        'tbxTargetTag
        '
        Me.tbxTargetTag.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxTargetTag.Location = New System.Drawing.Point(83, 96)
        Me.tbxTargetTag.Name = "tbxTargetTag"
        Me.tbxTargetTag.Size = New System.Drawing.Size(145, 19)
        Me.tbxTargetTag.TabIndex = 23
        '
        'listBox1
        '
        Me.listBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.listBox1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.listBox1.Location = New System.Drawing.Point(0, 0)
        Me.listBox1.Name = "listBox1"
        Me.listBox1.Size = New System.Drawing.Size(238, 93)
        Me.listBox1.TabIndex = 1
        '
        'frmLock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 273)
        Me.Controls.Add(Me.panel1)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmLock"
        Me.Text = "frmLock"
        Me.panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents cbxAction As System.Windows.Forms.ComboBox
    Private WithEvents chkUSER As System.Windows.Forms.CheckBox
    Private WithEvents chkTID As System.Windows.Forms.CheckBox
    Private WithEvents chkEPC As System.Windows.Forms.CheckBox
    Private WithEvents chkAccessPassword As System.Windows.Forms.CheckBox
    Private WithEvents chkKillPassword As System.Windows.Forms.CheckBox
    Private WithEvents btnAction As System.Windows.Forms.Button
    Private WithEvents tbxAccessPassword As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents panel1 As System.Windows.Forms.Panel
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents tbxTargetTag As System.Windows.Forms.TextBox
    Private WithEvents listBox1 As System.Windows.Forms.ListBox

End Class
