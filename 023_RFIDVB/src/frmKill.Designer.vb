<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKill
    Inherits System.Windows.Forms.Form

    ''' <summary> Required designer variable. </summary>
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    ''' <summary> Clean up any resources being used. </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false. </param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Me.components IsNot Nothing) Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnKill = New System.Windows.Forms.Button()
        Me.tbxKillPassword = New System.Windows.Forms.TextBox()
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
        Me.label2.ForeColor = System.Drawing.Color.Red
        Me.label2.Location = New System.Drawing.Point(29, 157)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(201, 60)
        Me.label2.Text = "Warning : After completig kill operation, Tag can not be recovered."
        '
        'btnKill
        '
        Me.btnKill.Location = New System.Drawing.Point(10, 234)
        Me.btnKill.Name = "btnKill"
        Me.btnKill.Size = New System.Drawing.Size(218, 33)
        Me.btnKill.TabIndex = 32
        Me.btnKill.Text = "Kill"
        '
        'tbxKillPassword
        '
        Me.tbxKillPassword.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxKillPassword.Location = New System.Drawing.Point(83, 119)
        Me.tbxKillPassword.MaxLength = 8
        Me.tbxKillPassword.Name = "tbxKillPassword"
        Me.tbxKillPassword.Size = New System.Drawing.Size(145, 19)
        Me.tbxKillPassword.TabIndex = 29
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label4.Location = New System.Drawing.Point(9, 120)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(69, 15)
        Me.label4.Text = "Kill Pwd :"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.label2)
        Me.panel1.Controls.Add(Me.btnKill)
        Me.panel1.Controls.Add(Me.tbxKillPassword)
        Me.panel1.Controls.Add(Me.label4)
        Me.panel1.Controls.Add(Me.label1)
        Me.panel1.Controls.Add(Me.tbxTargetTag)
        Me.panel1.Controls.Add(Me.listBox1)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 0)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(235, 274)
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
        Me.tbxTargetTag.TabIndex = 28
        '
        'listBox1
        '
        Me.listBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.listBox1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.listBox1.Location = New System.Drawing.Point(0, 0)
        Me.listBox1.Name = "listBox1"
        Me.listBox1.Size = New System.Drawing.Size(235, 93)
        Me.listBox1.TabIndex = 27
        '
        'frmKill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(235, 274)
        Me.Controls.Add(Me.panel1)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmKill"
        Me.Text = "frmKill"
        Me.panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents btnKill As System.Windows.Forms.Button
    Private WithEvents tbxKillPassword As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents panel1 As System.Windows.Forms.Panel
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents tbxTargetTag As System.Windows.Forms.TextBox
    Private WithEvents listBox1 As System.Windows.Forms.ListBox
End Class
