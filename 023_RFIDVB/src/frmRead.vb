' Lets the user read a range of words from one memory bank of an RFID tag and lists each outcome.
' The constructor fills the bank, word-pointer, word-count and preset lists and sets the reader
' held by Form1 to its access operation time, and closing sets it back to unlimited, so the two
' calls pair up over the form's life. Choosing a preset forces a fixed bank, pointer and count and
' locks those lists until "User defined" is chosen again. The read button turns the selections, an
' optional access password and an optional EPC mask from the target tag into one ReadMemBank call.
Public Partial Class frmRead
    Public targetTag As String = String.Empty
    Private result As NRfidApi.RFID_RESULT = CType(4, NRfidApi.RFID_RESULT)
    ''' <summary>
    ''' A Char array with upper bound 1024 has 1025 elements, all null at start; ReadMemBank fills
    ''' it and the read handler keeps only the text before the first null.
    ''' </summary>
    Private buff As String = New String(New Char(1024) {})


    Public Sub New(ByVal _epc As String)
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

        Me.Text = "Read Example"
        Me.MinimizeBox = False
        Me.MaximizeBox = False
            Dim i As Integer, MaxEpcLen As Integer
            If _Native.Utils.IsWinCE Then
                Me.Menu = Nothing
                Panel1.Location = New Point(0, 0)
            End If

            targetTag = _epc
            MaxEpcLen = 64
            ' Tags longer than 64 characters are cut to their first 64, and that shortened value
            ' also becomes the default mask pattern.
            If targetTag.Length > MaxEpcLen Then
                targetTag = targetTag.Substring(0, MaxEpcLen)
            End If
            tbxTargetTag.Text = targetTag

            cbxMemBank.Items.Add("RESERVED")
            cbxMemBank.Items.Add("EPC")
            cbxMemBank.Items.Add("TID")
            cbxMemBank.Items.Add("USER")
            cbxMemBank.SelectedIndex = 1

            ' The pointer list holds 0 to 255 in order, so a list index equals the word pointer;
            ' index 2 means word 2.
            i = 0
            Do While i < 256
                cbxWordPtr.Items.Add(i.ToString)
                i += 1
            Loop

            cbxWordPtr.SelectedIndex = 2

            ' The count list starts at 1, so index n means n+1 words; index 5 below means 6 words.
            i = 1
            Do While i < 256
                cbxWordCnt.Items.Add(i.ToString())
                i = i + 1
            Loop

            cbxWordCnt.SelectedIndex = 5

            cbxPreDefined.Items.Add("User defined")
            cbxPreDefined.Items.Add("Access password")
            cbxPreDefined.Items.Add("Kill password")
            cbxPreDefined.Items.Add("Protocol-control word")
            cbxPreDefined.SelectedIndex = 0

            Form1.rfid.OperationTime = Form1.ACCESS_TIME_SECONDS
    End Sub

    ''' <summary>
    ''' Restores the unlimited operation time set aside by the constructor.
    ''' </summary>
    Private Sub frmRead_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Form1.rfid.OperationTime = Form1.ACCESS_TIME_UNLIMITED
    End Sub

    Public Sub AddString(ByVal str As String)
        listBox1.Items.Add(str)
        ' Selecting the last item keeps the newest result in view.
        listBox1.SelectedIndex = (listBox1.Items.Count - 1)
    End Sub

    Private Sub cbxPreDefined_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxPreDefined.SelectedIndexChanged
        Dim selectedItem As Integer = cbxPreDefined.SelectedIndex
        Select Case selectedItem
            Case 0          'user define
                cbxMemBank.SelectedIndex = 1
                cbxWordPtr.SelectedIndex = 2
                cbxWordCnt.SelectedIndex = 5
                Exit Select
            Case 1          'access password
                ' Access password preset: RESERVED bank, pointer 2, count index 1, which is 2
                ' words.
                cbxMemBank.SelectedIndex = 0
                cbxWordPtr.SelectedIndex = 2
                cbxWordCnt.SelectedIndex = 1
                Exit Select
            Case 2          'kill password
                cbxMemBank.SelectedIndex = 0
                ' Kill password preset: RESERVED bank, pointer 0, 2 words.
                cbxWordPtr.SelectedIndex = 0
                cbxWordCnt.SelectedIndex = 1
                Exit Select
            Case 3          'protocol-control word
                cbxMemBank.SelectedIndex = 1
                cbxWordPtr.SelectedIndex = 1
                ' Protocol-control preset: EPC bank, pointer 1, count index 0, which is 1 word.
                cbxWordCnt.SelectedIndex = 0
                Exit Select
        End Select
        If selectedItem = 0 Then
            cbxMemBank.Enabled = True
            cbxWordPtr.Enabled = True
            cbxWordCnt.Enabled = True
        Else
            cbxMemBank.Enabled = False
            cbxWordPtr.Enabled = False
            cbxWordCnt.Enabled = False
        End If
    End Sub

    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRead.Click
        Dim sAccPwd As String, returnData As String
        Dim mask As NRfidApi.RFIDMASKPARAMS
        Dim MemB As NRfidApi.MEM_BANK = NRfidApi.MEM_BANK.MEM_BANK_EPC
        Dim wordPtr As UInt32 = 0, wordCnt As UInt32 = 0

        sAccPwd = Nothing

        mask = New NRfidApi.RFIDMASKPARAMS
        returnData = String.Empty

        ' Indexes follow the order the banks were added in the constructor, so the list and this
        ' mapping must change together.
        Select Case cbxMemBank.SelectedIndex
            Case 0
                MemB = NRfidApi.MEM_BANK.MEM_BANK_RESERVED
                '"RESERVED":
                Exit Select
            Case 1
                MemB = NRfidApi.MEM_BANK.MEM_BANK_EPC
                '"EPC":
                Exit Select
            Case 2
                MemB = NRfidApi.MEM_BANK.MEM_BANK_TID
                '"TID":
                Exit Select
            Case 3
                MemB = NRfidApi.MEM_BANK.MEM_BANK_USER
                '"USER":
                Exit Select
        End Select

        ' The selected item text is always one of the numbers added in the constructor, so the
        ' conversion gets a numeric string.
        wordPtr = CType(cbxWordPtr.SelectedItem.ToString(), UInteger)
        wordCnt = CType(cbxWordCnt.SelectedItem.ToString(), UInteger)
        '----- Access Password -----
        If Not String.IsNullOrEmpty(tbxAccessPassword.Text) Then
            ' An empty box passes; any other length but 8 stops the read, with a message that
            ' treats 8 characters as 4 bytes.
            If tbxAccessPassword.Text.Length <> 8 Then
                MessageBox.Show("Access password is 4 bytes")
                tbxAccessPassword.Focus()
                tbxAccessPassword.SelectAll()
                Return
            End If
        End If

        ' When the box is empty this gives an empty string rather than Nothing.
        sAccPwd = tbxAccessPassword.Text.Trim()
        '----- Target Tag -----
        If Not String.IsNullOrEmpty(tbxTargetTag.Text) Then
            ' With an empty target box the mask keeps the values it had when created.
            mask.MemBank = NRfidApi.MEM_BANK.MEM_BANK_EPC
            mask.nOffSet = 4
            mask.MaskPattern = tbxTargetTag.Text.Trim()
        End If

        ' The read runs on the UI thread, so the button stays disabled and the wait cursor shows
        ' until it returns.
        btnRead.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        result = Form1.rfid.ReadMemBank(True, MemB, wordPtr, wordCnt, False, sAccPwd, mask, buff)
        Cursor.Current = Cursors.Default
        btnRead.Enabled = True
        If result = NRfidApi.RFID_RESULT.RFID_ERROR_SUCCESS Then
            returnData = buff.Substring(0, buff.IndexOf(ControlChars.NullChar))
            Me.AddString(returnData)
            _Native.Utils.PlaySound("\Windows\Success.wav")
        Else
            ' On failure the list shows the name of the result code.
            Me.AddString(result.ToString())
            _Native.Utils.PlaySound("\Windows\Fail.wav")
        End If
    End Sub
End Class
