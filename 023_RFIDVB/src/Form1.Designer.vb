<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private mainMenu1 As System.Windows.Forms.MainMenu

#Region "Windows Form Designer generated code"
    ''' <summary> 
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.listView1 = New System.Windows.Forms.ListView()
        Me.columnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.btnKill = New System.Windows.Forms.Button()
        Me.btnLock = New System.Windows.Forms.Button()
        Me.btnWrite = New System.Windows.Forms.Button()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnInventory = New System.Windows.Forms.Button()
        Me.numericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.comboBox3 = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.comboBox2 = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.comboBox1 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'listView1
        '
        Me.listView1.Columns.Add(Me.columnHeader1)
        Me.listView1.Columns.Add(Me.columnHeader2)
        Me.listView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.listView1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.listView1.FullRowSelect = True
        Me.listView1.Location = New System.Drawing.Point(0, 0)
        Me.listView1.Name = "listView1"
        Me.listView1.Size = New System.Drawing.Size(245, 134)
        Me.listView1.TabIndex = 1
        Me.listView1.View = System.Windows.Forms.View.Details
        '
        'columnHeader1
        '
        Me.columnHeader1.Text = "Data"
        Me.columnHeader1.Width = 189
        '
        'columnHeader2
        '
        Me.columnHeader2.Text = "Count"
        Me.columnHeader2.Width = 43
        '
        'btnKill
        '
        Me.btnKill.Location = New System.Drawing.Point(125, 243)
        Me.btnKill.Name = "btnKill"
        Me.btnKill.Size = New System.Drawing.Size(113, 22)
        Me.btnKill.TabIndex = 12
        Me.btnKill.Text = "Kill"
        '
        'btnLock
        '
        Me.btnLock.Location = New System.Drawing.Point(6, 243)
        Me.btnLock.Name = "btnLock"
        Me.btnLock.Size = New System.Drawing.Size(113, 22)
        Me.btnLock.TabIndex = 11
        Me.btnLock.Text = "Lock"
        '
        'btnWrite
        '
        Me.btnWrite.Location = New System.Drawing.Point(125, 215)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(113, 22)
        Me.btnWrite.TabIndex = 10
        Me.btnWrite.Text = "Write"
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(6, 215)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(113, 22)
        Me.btnRead.TabIndex = 9
        Me.btnRead.Text = "Read"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(6, 187)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(113, 22)
        Me.btnClear.TabIndex = 8
        Me.btnClear.Text = "Clear"
        '
        'btnInventory
        '
        Me.btnInventory.Location = New System.Drawing.Point(125, 187)
        Me.btnInventory.Name = "btnInventory"
        Me.btnInventory.Size = New System.Drawing.Size(113, 22)
        Me.btnInventory.TabIndex = 7
        Me.btnInventory.Text = "Start inventory"
        '
        'numericUpDown1
        '
        Me.numericUpDown1.Location = New System.Drawing.Point(178, 160)
        Me.numericUpDown1.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.numericUpDown1.Name = "numericUpDown1"
        Me.numericUpDown1.Size = New System.Drawing.Size(58, 24)
        Me.numericUpDown1.TabIndex = 23
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(178, 137)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(58, 20)
        Me.label4.Text = "Q Value"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(125, 137)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(48, 20)
        Me.label3.Text = "Power"
        '
        'comboBox3
        '
        Me.comboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBox3.Location = New System.Drawing.Point(125, 160)
        Me.comboBox3.Name = "comboBox3"
        Me.comboBox3.Size = New System.Drawing.Size(47, 23)
        Me.comboBox3.TabIndex = 22
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(69, 137)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(59, 20)
        Me.label2.Text = "Target"
        '
        'comboBox2
        '
        Me.comboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBox2.Location = New System.Drawing.Point(66, 160)
        Me.comboBox2.Name = "comboBox2"
        Me.comboBox2.Size = New System.Drawing.Size(55, 23)
        Me.comboBox2.TabIndex = 21
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 137)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(55, 20)
        Me.label1.Text = "Session"
        '
        'comboBox1
        '
        Me.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBox1.Location = New System.Drawing.Point(8, 160)
        Me.comboBox1.Name = "comboBox1"
        Me.comboBox1.Size = New System.Drawing.Size(52, 23)
        Me.comboBox1.TabIndex = 20
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(245, 270)
        Me.Controls.Add(Me.numericUpDown1)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.comboBox3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.comboBox2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.comboBox1)
        Me.Controls.Add(Me.btnKill)
        Me.Controls.Add(Me.btnLock)
        Me.Controls.Add(Me.btnWrite)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnInventory)
        Me.Controls.Add(Me.listView1)
        Me.Menu = Me.mainMenu1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private WithEvents listView1 As System.Windows.Forms.ListView
    Private WithEvents columnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents btnKill As System.Windows.Forms.Button
    Private WithEvents btnLock As System.Windows.Forms.Button
    Private WithEvents btnWrite As System.Windows.Forms.Button
    Private WithEvents btnRead As System.Windows.Forms.Button
    Private WithEvents btnClear As System.Windows.Forms.Button
    Private WithEvents btnInventory As System.Windows.Forms.Button
    Private WithEvents numericUpDown1 As System.Windows.Forms.NumericUpDown
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents comboBox3 As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents comboBox2 As System.Windows.Forms.ComboBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents comboBox1 As System.Windows.Forms.ComboBox
End Class
