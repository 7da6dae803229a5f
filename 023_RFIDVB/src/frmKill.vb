Imports NRfidApi
Imports System.ComponentModel

Partial Public Class frmKill

    Public targetTag As String = String.Empty
    Private result As RFID_RESULT = RFID_RESULT.RFID_API_PARAM_ERROR


    Public Sub New(ByVal _epc As String)
        'In the following code, we process the text and control Kill by now
        'but you can expand the form window better to add more control such as selection the Kill Bank or Facreset password
        Me.InitializeComponent()

        Me.Text = "Kill Example"
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        If _Native.Utils.IsWinCE Then
            Me.Menu = Nothing
            panel1.Location = New System.Drawing.Point(0, 0)
                'if the window has menu in WinCE, panel1 do not start to draw from top-left corner.
        End If

        targetTag = _epc
        Dim nMaxtag As Int32 = 64
        ' Longer tag codes are cut to their first 64 characters.
        If targetTag.Length > nMaxtag Then
            targetTag = targetTag.Substring(0, nMaxtag)
        End If
        Me.tbxTargetTag.Text = targetTag
        ' Sets the reader's operation time for this form only; frmKill_Closing puts it back to 0,
        ' so keep the two paired.
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_SECONDS
    End Sub

    Private Sub frmKill_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_UNLIMITED
    End Sub

    Public Sub AddString(ByVal str As String)
        Me.listBox1.Items.Add(str)
            'This text box is only for showing the information in this form.
        Me.listBox1.SelectedIndex = Me.listBox1.Items.Count - 1
    End Sub

#Region "GUI Events"
#Region "Kill"
    Private Sub btnKill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKill.Click
        'They are default parameter for Kill operation use mask
        Dim pStrKillPassWord As String = Nothing
        'Take Kill password from the text box.
        Dim mask As New RFIDMASKPARAMS

            If Not String.IsNullOrEmpty(tbxKillPassword.Text) Then
                ' An empty password skips this check and the kill is still sent. A non-empty one
                ' must be exactly 8 characters, which the message counts as 4 bytes.
                If tbxKillPassword.Text.Length <> 8 Then
                    MessageBox.Show("Kill password is 4 bytes")
                    tbxKillPassword.Focus()
                    tbxKillPassword.SelectAll()
                    Return
                End If
            End If
            pStrKillPassWord = tbxKillPassword.Text.Trim()

            ' The mask is filled only when a password was typed; otherwise KillTag gets a default
            ' RFIDMASKPARAMS.
            If Not String.IsNullOrEmpty(tbxKillPassword.Text) Then
                mask.MemBank = MEM_BANK.RFID_3_MAX_EPC_PERM_MEMORY
                mask.nOffSet = &H4
                mask.MaskPattern = tbxTargetTag.Text.Trim()
            End If

            Me.btnKill.Enabled = False
            Cursor.Current = Cursors.WaitCursor
        result = Form1.rfid.KillTag(True, pStrKillPassWord, False, mask)
        Cursor.Current = Cursors.[Default]
        Me.btnKill.Enabled = True
        ' Every attempt is logged by its result name, success or not.
        Me.AddString(result.ToString())
        If result = RFID_RESULT.RFID_API_SUCCESS Then
            _Native.Utils.PlaySound("\Windows\Success.wav")
        Else
            _Native.Utils.PlaySound("\Windows\Fail.wav")
        End If
    End Sub
#End Region
#End Region


End Class
