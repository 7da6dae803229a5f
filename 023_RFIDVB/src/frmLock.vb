' Lets the user lock, unlock, permalock or permaunlock memory areas of one tag through the shared
' reader object Form1.rfid. The tag is picked by its EPC. The constructor shows that EPC, fills
' the action list and sets a limited operation time on the reader; closing the form sets the time
' back to unlimited. Each click checks the access password and builds a mask from the target tag
' text. It then calls the reader for the chosen action and each checked area, logs results through
' AddString and plays a sound for the last result.
Imports NRfidApi

Public Partial Class frmLock

    ''' <summary>
    ''' Holds the EPC passed to the constructor, cut to at most 64 characters.
    ''' </summary>
    Public targetTag As String = String.Empty

    ''' <summary>
    ''' This is a field, not a local. Each click sets it back to OTHER_ERROR, which Permalock or
    ''' Permaunlock with no area checked lists.
    ''' </summary>
    Dim result As RFID_RESULT = RFID_RESULT.OTHER_ERROR



    Public Sub New(ByVal _epc As String)
        InitializeComponent()

        Me.Text = "Lock Example"

        Me.MinimizeBox = False

        Me.MaximizeBox = False

        ' device menu
        If _Native.Utils.IsWinCE Then
            ' On Windows CE the form drops its menu and moves panel1 to the top-left corner.
            Me.Menu = Nothing
            panel1.Location = New System.Drawing.Point(0, 0)

        End If

        targetTag = _epc

        Dim maxlen As Integer = 64

        ' A 70-character EPC, for example, keeps only its first 64 characters.
        If targetTag.Length > maxlen Then
            targetTag = targetTag.Substring(0, maxlen)
        End If

        tbxTargetTag.Text = targetTag

        cbxAction.Items.Add("Lock")
        cbxAction.Items.Add("UnLock")
        cbxAction.Items.Add("Permalock")
        cbxAction.Items.Add("Permaunlock")

        ' Going from no selection to index 0 raises SelectedIndexChanged, so the button reads "Do
        ' Lock" from the start.
        cbxAction.SelectedIndex = 0

    
        ' The reader's operation time stays limited only while this form is open; frmLock_Closing
        ' restores the unlimited value.
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_SECONDS

    End Sub
    ' frmLock
    Private Sub frmLock_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_UNLIMITED
    End Sub
    ' frmLock_Closing

    Public Sub AddString(ByVal str As String)
        listBox1.Items.Add(str)

        ' Selecting the newest item scrolls the list so the latest result stays visible.
        listBox1.SelectedIndex = listBox1.Items.Count - 1

    End Sub
    ' AddString

    Private Sub cbxAction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxAction.SelectedIndexChanged
        ' Indexes follow the order in which the constructor added the actions. Any other index
        ' leaves the button text as it is.
        Select Case cbxAction.SelectedIndex
            Case 0
                btnAction.Text = "Do Lock"
            Case 1
                btnAction.Text = "Do UnLock"
            Case 2
                btnAction.Text = "Do Perma-lock"
            Case 3
                btnAction.Text = "Do Perma-unlock"
            Case Else
        End Select

    End Sub
    ' cbxAction_SelectedIndexChanged

    Private Sub btnAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAction.Click

        Dim accessPwdString As String = Nothing
        Dim lockFields As New LOCKUNLOCKFIELD()
        Dim mp As New RFIDMASKPARAMS()

        ' An empty password passes this check. A non-empty one must be exactly 8 characters, and
        ' spaces count here because trimming happens only afterwards.
        If Not String.IsNullOrEmpty(tbxAccessPassword.Text) Then
            If tbxAccessPassword.Text.Length <> 8 Then
                windows.forms.messageBox.show("Access password is 4 bytes")
                tbxAccessPassword.Focus()
                tbxAccessPassword.SelectAll()
                Return
            End If
        End If

        accessPwdString = tbxAccessPassword.Text.Trim()

        ' With an empty target tag the mask keeps its default values. Otherwise the trimmed EPC
        ' text becomes the pattern in the EPC bank at offset 4.
        If Not String.IsNullOrEmpty(tbxTargetTag.Text) Then
            mp.MemBank = MEM_BANK.EPC
            mp.nOffSet = 4
            mp.MaskPattern = tbxTargetTag.Text.Trim()
        End If


        ' The button stays disabled and the wait cursor shows until every reader call below has
        ' returned.
        btnAction.Enabled = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        result = RFID_RESULT.OTHER_ERROR
        Select Case cbxAction.SelectedIndex
            Case 0
                lockFields.bAccessPassword = chkAccessPassword.Checked
                lockFields.bEPC = chkEPC.Checked
                lockFields.bKillPassword = chkKillPassword.Checked
                lockFields.bTID = chkTID.Checked

                lockFields.bUSER = chkUSER.Checked
                ' A single call covers every checked area at once through the flags in lockFields.
                result = Form1.rfid.LockField(True, lockFields, False, accessPwdString, mp)
            Case 1
                lockFields.bAccessPassword = chkAccessPassword.Checked
                lockFields.bEPC = chkEPC.Checked
                lockFields.bKillPassword = chkKillPassword.Checked
                lockFields.bTID = chkTID.Checked
                lockFields.bUSER = chkUSER.Checked

                result = Form1.rfid.UnLockField(True, lockFields, False, accessPwdString, mp)
            Case 2
                ' Permalock makes a separate call for each checked area, in the order kill
                ' password, access password, EPC, TID, USER. The third argument True selects
                ' permalock, and each result is logged at once.
                If chkKillPassword.Checked Then
                    result = Form1.rfid.Permalock(True, _
                                                  PERMALOCK_FIELD.PERMALOCK_KILLPWD, _
                                                  True, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkAccessPassword.Checked Then
                    result = Form1.rfid.Permalock(True, _
                                                  PERMALOCK_FIELD.PERMALOCK_ACCEPWD, _
                                                  True, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkEPC.Checked Then
                    result = Form1.rfid.Permalock(True, PERMALOCK_FIELD.PERMALOCK_EPC, True, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkTID.Checked Then
                    result = Form1.rfid.Permalock(True, PERMALOCK_FIELD.PERMALOCK_TID, True, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkUSER.Checked Then
                    ' The USER result is not logged here. The final AddString after the Select
                    ' logs it. When USER is unchecked, that final line repeats the previous area's
                    ' result.
                    result = Form1.rfid.Permalock(True, PERMALOCK_FIELD.PERMALOCK_USER, True, False, accessPwdString, mp)
                End If
            Case 3

                ' Same sequence as permalock, but the third argument False selects permaunlock.
                If chkKillPassword.Checked Then
                    result = Form1.rfid.Permalock(True, _
                                                  PERMALOCK_FIELD.PERMALOCK_KILLPWD, _
                                                  False, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkAccessPassword.Checked Then
                    result = Form1.rfid.Permalock(True, _
                                                  PERMALOCK_FIELD.PERMALOCK_ACCEPWD, _
                                                  False, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkEPC.Checked Then
                    result = Form1.rfid.Permalock(True, _
                                                  PERMALOCK_FIELD.PERMALOCK_EPC, _
                                                  False, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkTID.Checked Then
                    result = Form1.rfid.Permalock(True, PERMALOCK_FIELD.PERMALOCK_TID, False, False, accessPwdString, mp)
                    AddString(result.ToString())
                End If

                If chkUSER.Checked Then
                    result = Form1.rfid.Permalock(True, PERMALOCK_FIELD.PERMALOCK_USER, False, False, accessPwdString, mp)
                End If
            Case Else

        End Select
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.[Default]
        btnAction.Enabled = True
        ' result holds only the last call's outcome. If EPC failed and USER then succeeded, this
        ' shows success.
        AddString(result.ToString())
        ' The sound reflects only the last reader call, not every area tried.
        If result = RFID_RESULT.RFID_API_SUCCESS Then
            _Native.Utils.PlaySound("\Windows\Success.wav")
        Else
            _Native.Utils.PlaySound("\Windows\Fail.wav")
        End If

    End Sub
    ' btnAction_Click


End Class
' frmLock
