<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWrite
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private mainMenu1 As System.Windows.Forms.MainMenu

    '过程 Dispose 重写基类 Dispose，以便清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Private WithEvents panel1 As System.Windows.Forms.Panel
    Private WithEvents tbxWriteData As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents btnWrite As System.Windows.Forms.Button
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents cbxWordPtr As System.Windows.Forms.ComboBox
    Private WithEvents cbxMemBank As System.Windows.Forms.ComboBox
    Private WithEvents tbxAccessPassword As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents tbxTargetTag As System.Windows.Forms.TextBox
    Private WithEvents listBox1 As System.Windows.Forms.ListBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.tbxWriteData = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.btnWrite = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.cbxWordPtr = New System.Windows.Forms.ComboBox()
        Me.cbxMemBank = New System.Windows.Forms.ComboBox()
        Me.tbxAccessPassword = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.tbxTargetTag = New System.Windows.Forms.TextBox()
        Me.listBox1 = New System.Windows.Forms.ListBox()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.tbxWriteData)
        Me.panel1.Controls.Add(Me.label3)
        Me.panel1.Controls.Add(Me.btnWrite)
        Me.panel1.Controls.Add(Me.label2)
        Me.panel1.Controls.Add(Me.label15)
        Me.panel1.Controls.Add(Me.cbxWordPtr)
        Me.panel1.Controls.Add(Me.cbxMemBank)
        Me.panel1.Controls.Add(Me.tbxAccessPassword)
        Me.panel1.Controls.Add(Me.label4)
        Me.panel1.Controls.Add(Me.label1)
        Me.panel1.Controls.Add(Me.tbxTargetTag)
        Me.panel1.Controls.Add(Me.listBox1)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel1.Location = New System.Drawing.Point(0, 0)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(235, 271)
        '
        'tbxWriteData
        '
        Me.tbxWriteData.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxWriteData.Location = New System.Drawing.Point(12, 201)
        Me.tbxWriteData.Multiline = True
        Me.tbxWriteData.Name = "tbxWriteData"
        Me.tbxWriteData.Size = New System.Drawing.Size(216, 32)
        Me.tbxWriteData.TabIndex = 43
        '
        'label3
        '
        Me.label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label3.Location = New System.Drawing.Point(13, 187)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(116, 12)
        Me.label3.Text = "write data(Hex)"
        '
        'btnWrite
        '
        Me.btnWrite.Location = New System.Drawing.Point(10, 236)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(218, 33)
        Me.btnWrite.TabIndex = 42
        Me.btnWrite.Text = "Write"
        '
        'label2
        '
        Me.label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label2.Location = New System.Drawing.Point(110, 145)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(44, 12)
        Me.label2.Text = "WordPtr"
        '
        'label15
        '
        Me.label15.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label15.Location = New System.Drawing.Point(26, 145)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(51, 12)
        Me.label15.Text = "MemBank"
        '
        'cbxWordPtr
        '
        Me.cbxWordPtr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxWordPtr.Location = New System.Drawing.Point(103, 160)
        Me.cbxWordPtr.Name = "cbxWordPtr"
        Me.cbxWordPtr.Size = New System.Drawing.Size(59, 23)
        Me.cbxWordPtr.TabIndex = 41
        '
        'cbxMemBank
        '
        Me.cbxMemBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMemBank.Location = New System.Drawing.Point(12, 160)
        Me.cbxMemBank.Name = "cbxMemBank"
        Me.cbxMemBank.Size = New System.Drawing.Size(85, 23)
        Me.cbxMemBank.TabIndex = 40
        '
        'tbxAccessPassword
        '
        Me.tbxAccessPassword.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxAccessPassword.Location = New System.Drawing.Point(83, 121)
        Me.tbxAccessPassword.MaxLength = 8
        Me.tbxAccessPassword.Name = "tbxAccessPassword"
        Me.tbxAccessPassword.Size = New System.Drawing.Size(145, 19)
        Me.tbxAccessPassword.TabIndex = 39
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label4.Location = New System.Drawing.Point(9, 122)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(69, 15)
        Me.label4.Text = "Access Pwd :"
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label1.Location = New System.Drawing.Point(13, 101)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(67, 15)
        Me.label1.Text = "Target Tag :"
        '
        'tbxTargetTag
        '
        Me.tbxTargetTag.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxTargetTag.Location = New System.Drawing.Point(83, 98)
        Me.tbxTargetTag.Name = "tbxTargetTag"
        Me.tbxTargetTag.Size = New System.Drawing.Size(145, 19)
        Me.tbxTargetTag.TabIndex = 38
        '
        'listBox1
        '
        Me.listBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.listBox1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.listBox1.Location = New System.Drawing.Point(0, 0)
        Me.listBox1.Name = "listBox1"
        Me.listBox1.Size = New System.Drawing.Size(235, 93)
        Me.listBox1.TabIndex = 37
        '
        'frmWrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(235, 271)
        Me.Controls.Add(Me.panel1)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmWrite"
        Me.Text = "frmWrite"
        Me.panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
