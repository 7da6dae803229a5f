' Writes hex data into one memory bank of an RFID tag through the shared reader held by Form1. The
' constructor fills the bank and word pointer lists, shows the target EPC cut to 64 characters,
' and sets the reader's operation time to the access limit. Closing the form restores unlimited
' operation time, so the two settings come in pairs. The write button reads the choices, checks
' the password, builds a mask from the target text, calls WriteMemBank and logs the result code.
Imports System.ComponentModel
Imports _Native
Imports NRfidApi

Public Class frmWrite
    Public targetTag As String = [String].Empty
    Private result As RFID_RESULT = RFID_RESULT.RFID_ERROR_INVALID_HANDLE

    Public Sub New(ByVal _epc As String)
        '
        ' Windows 窗体设计器支持所必需的
        '
        InitializeComponent()

        Me.Text = "Write Example"
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        If Utils.IsWinCE Then
            Me.Menu = Nothing
            panel1.Location = New Point(0, 0)
        End If

        targetTag = _epc
        Dim maxlen As Integer = 64
        ' A longer EPC is cut, so 70 characters keep only the first 64.
        If targetTag.Length > maxlen Then
            targetTag = targetTag.Substring(0, maxlen)
        End If
        Me.tbxTargetTag.Text = targetTag
        Me.cbxMemBank.Items.Add("RESERVED")
        Me.cbxMemBank.Items.Add("EPC")
        Me.cbxMemBank.Items.Add("TID")
        Me.cbxMemBank.Items.Add("USER")
        ' Index 1 selects EPC, and the item order matches the Select Case in btnWrite_Click.
        Me.cbxMemBank.SelectedIndex = 1
        Dim i As Integer = 0
        While i < 256
            Me.cbxWordPtr.Items.Add(i.ToString())
            i += 1
        End While
        ' The list holds "0" to "255", so index 2 selects word pointer 2.
        Me.cbxWordPtr.SelectedIndex = 2
        Me.tbxWriteData.Text = "41424344"
        'Operation time
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_SECONDS
    End Sub

    Private Sub frmWrite_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        'Operation  time
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_UNLIMITED
    End Sub

#Region "    Local Functions"

    Public Sub AddString(ByVal str As String)
        listBox1.Items.Add(str)
        ' Selecting the newest item scrolls the list to the latest result.
        listBox1.SelectedIndex = listBox1.Items.Count - 1
    End Sub 'AddString

#End Region

    Private Sub btnWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWrite.Click
        Dim mem As MEM_BANK = MEM_BANK.MEM_BANK_EPC
        Dim wordPtr As UInt32 = 0
        Dim accessPassword As [String] = Nothing
        Dim mask As New RFIDMASKPARAMS()
        Dim writeData As [String] = [String].Empty

        Select Case cbxMemBank.SelectedIndex
            Case 0
                mem = MEM_BANK.MEM_BANK_RESERVED
                Exit Select
            Case 1
                mem = MEM_BANK.MEM_BANK_EPC
                Exit Select
            Case 2
                mem = MEM_BANK.MEM_BANK_TID
                Exit Select
            Case 3
                mem = MEM_BANK.MEM_BANK_USER
                Exit Select
        End Select

        ' Items are decimal strings, so the selected text converts straight to the word offset.
        wordPtr = CUInt(cbxWordPtr.SelectedItem.ToString())

        If Not [String].IsNullOrEmpty(tbxAccessPassword.Text) Then
            ' Eight hex characters make the 4-byte password; an empty box skips the check and
            ' passes an empty string.
            If tbxAccessPassword.Text.Length <> 8 Then
                MessageBox.Show("Access password is 4 bytes")
                tbxAccessPassword.Focus()
                tbxAccessPassword.SelectAll()
                Return
            End If
        End If
        accessPassword = tbxAccessPassword.Text.Trim()

        writeData = tbxWriteData.Text.Trim()

        ' With an empty target box the mask keeps its default values.
        If Not [String].IsNullOrEmpty(tbxTargetTag.Text) Then
            mask.MemBank = MEM_BANK.MEM_BANK_EPC
            mask.nOffSet = 4
            mask.MaskPattern = tbxTargetTag.Text.Trim()
        End If
        ' The button stays disabled and the wait cursor shows while WriteMemBank runs on the UI
        ' thread.
        btnWrite.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        result = Form1.rfid.WriteMemBank(True, mem, wordPtr, writeData, False, accessPassword, mask)
        Cursor.Current = Cursors.Default
        btnWrite.Enabled = True

        AddString(result.ToString())
        ' Any result other than RFID_OK plays the failure sound.
        If result = RFID_RESULT.RFID_OK Then
            Utils.PlaySound("\Windows\Success.wav")
        Else
            Utils.PlaySound("\Windows\Fail.wav")
        End If
    End Sub
End Class
