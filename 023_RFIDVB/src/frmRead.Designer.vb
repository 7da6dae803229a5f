<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRead
    Inherits System.Windows.Forms.Form


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer 'Required by the Windows Form Designer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cbxPreDefined = New System.Windows.Forms.ComboBox()
        Me.tbxAccessPassword = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.cbxWordCnt = New System.Windows.Forms.ComboBox()
        Me.cbxWordPtr = New System.Windows.Forms.ComboBox()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbxMemBank = New System.Windows.Forms.ComboBox()
        Me.tbxTargetTag = New System.Windows.Forms.TextBox()
        Me.listBox1 = New System.Windows.Forms.ListBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.label5)
        Me.Panel1.Controls.Add(Me.cbxPreDefined)
        Me.Panel1.Controls.Add(Me.tbxAccessPassword)
        Me.Panel1.Controls.Add(Me.label4)
        Me.Panel1.Controls.Add(Me.label2)
        Me.Panel1.Controls.Add(Me.label3)
        Me.Panel1.Controls.Add(Me.label15)
        Me.Panel1.Controls.Add(Me.cbxWordCnt)
        Me.Panel1.Controls.Add(Me.cbxWordPtr)
        Me.Panel1.Controls.Add(Me.btnRead)
        Me.Panel1.Controls.Add(Me.label1)
        Me.Panel1.Controls.Add(Me.cbxMemBank)
        Me.Panel1.Controls.Add(Me.tbxTargetTag)
        Me.Panel1.Controls.Add(Me.listBox1)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(222, 274)
        '
        'label5
        '
        Me.label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label5.Location = New System.Drawing.Point(4, 193)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(141, 15)
        Me.label5.Text = "Predefined value :"
        '
        'cbxPreDefined
        '
        Me.cbxPreDefined.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPreDefined.Location = New System.Drawing.Point(1, 211)
        Me.cbxPreDefined.Name = "cbxPreDefined"
        Me.cbxPreDefined.Size = New System.Drawing.Size(217, 23)
        Me.cbxPreDefined.TabIndex = 32
        '
        'tbxAccessPassword
        '
        Me.tbxAccessPassword.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxAccessPassword.Location = New System.Drawing.Point(74, 123)
        Me.tbxAccessPassword.MaxLength = 8
        Me.tbxAccessPassword.Name = "tbxAccessPassword"
        Me.tbxAccessPassword.Size = New System.Drawing.Size(145, 19)
        Me.tbxAccessPassword.TabIndex = 31
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label4.Location = New System.Drawing.Point(0, 124)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(69, 15)
        Me.label4.Text = "Access Pwd :"
        '
        'label2
        '
        Me.label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label2.Location = New System.Drawing.Point(101, 147)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(44, 12)
        Me.label2.Text = "WordPtr"
        '
        'label3
        '
        Me.label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label3.Location = New System.Drawing.Point(165, 147)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(46, 12)
        Me.label3.Text = "WordCnt"
        '
        'label15
        '
        Me.label15.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label15.Location = New System.Drawing.Point(17, 147)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(51, 12)
        Me.label15.Text = "MemBank"
        '
        'cbxWordCnt
        '
        Me.cbxWordCnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxWordCnt.Location = New System.Drawing.Point(159, 162)
        Me.cbxWordCnt.Name = "cbxWordCnt"
        Me.cbxWordCnt.Size = New System.Drawing.Size(59, 23)
        Me.cbxWordCnt.TabIndex = 30
        '
        'cbxWordPtr
        '
        Me.cbxWordPtr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxWordPtr.Location = New System.Drawing.Point(94, 162)
        Me.cbxWordPtr.Name = "cbxWordPtr"
        Me.cbxWordPtr.Size = New System.Drawing.Size(59, 23)
        Me.cbxWordPtr.TabIndex = 29
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(1, 238)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(218, 33)
        Me.btnRead.TabIndex = 28
        Me.btnRead.Text = "Read"
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.label1.Location = New System.Drawing.Point(4, 103)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(67, 15)
        Me.label1.Text = "Target Tag :"
        '
        'cbxMemBank
        '
        Me.cbxMemBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMemBank.Location = New System.Drawing.Point(3, 162)
        Me.cbxMemBank.Name = "cbxMemBank"
        Me.cbxMemBank.Size = New System.Drawing.Size(85, 23)
        Me.cbxMemBank.TabIndex = 26
        '
        'tbxTargetTag
        '
        Me.tbxTargetTag.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.tbxTargetTag.Location = New System.Drawing.Point(74, 100)
        Me.tbxTargetTag.Name = "tbxTargetTag"
        Me.tbxTargetTag.Size = New System.Drawing.Size(145, 19)
        Me.tbxTargetTag.TabIndex = 25
        '
        'listBox1
        '
        Me.listBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.listBox1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.listBox1.Location = New System.Drawing.Point(0, 0)
        Me.listBox1.Name = "listBox1"
        Me.listBox1.Size = New System.Drawing.Size(222, 93)
        Me.listBox1.TabIndex = 3
        '
        'frmRead
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(228, 280)
        Me.Controls.Add(Me.Panel1)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmRead"
        Me.Text = "frmRead"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents cbxPreDefined As System.Windows.Forms.ComboBox
    Private WithEvents tbxAccessPassword As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents cbxWordCnt As System.Windows.Forms.ComboBox
    Private WithEvents cbxWordPtr As System.Windows.Forms.ComboBox
    Private WithEvents btnRead As System.Windows.Forms.Button
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents cbxMemBank As System.Windows.Forms.ComboBox
    Private WithEvents tbxTargetTag As System.Windows.Forms.TextBox
    Private WithEvents listBox1 As System.Windows.Forms.ListBox

End Class
