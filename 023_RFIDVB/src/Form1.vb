Imports System.Threading
Imports System.ComponentModel

Imports _Native

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Public Shared rfid As NRfidApi.RfidApi = Nothing
    Public Shared qTags As Queue = Nothing
    Public Shared htTags As Hashtable = Nothing

    Public sysService As NSysSvcApi.SysSvcApi = Nothing
    Public result As NRfidApi.RFID_RESULT = NRfidApi.RFID_RESULT.FAIL
    Public eventStartDequeue As AutoResetEvent = Nothing
    Public threadDequeue As Thread = Nothing
    Public Const title As String = "RFID Example"

    Public m_nMaxPower As UInteger = 0

    Public Const ACCESS_TIME_SECONDS As Integer = 3
    Public Const ACCESS_TIME_UNLIMITED As Integer = 0

    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = title

        ' Turning off the Minimize, Maximize/Restore button;
        Me.MinimizeBox = False
        Me.MaximizeBox = False

        If Utils.IsWinCE Then
            Me.Menu = Nothing
        End If

        sysService = New NSysSvcApi.SysSvcApi()
        Dim hwOptions As New NSysSvcApi.HW_OPTIONS()
        sysService.GetHardwareOptions(hwOptions)
        ' Without UHF hardware, Load returns before rfid is created, so the button handlers return
        ' early on their rfid check.
        If hwOptions.UHF = NSysSvcApi.HW_TYPE_UHF.NONE Then
            sysService.Dispose()
            sysService = Nothing
            MessageBox.Show("RFID is not found!")
            Return
        End If

        rfid = New NRfidApi.RfidApi()

        ' Initialize the RFID device.
        result = rfid.PowerOn()
        If result <> NRfidApi.RFID_RESULT.OK Then
            MessageBox.Show("PowerOn : " + result.ToString())
            Return
        End If

        ' Open a connection with RFID.
        result = rfid.Open()
        If (result <> NRfidApi.RFID_RESULT.OK) Then
            ' If Open fails, the reader is powered off again so it is not left on.
            rfid.PowerOff()
            MessageBox.Show("Open : " + result.ToString())
            Return
        End If

        ' Set the default values before changing.
        comboBox1.Items.Add("S0")
        comboBox1.Items.Add("S1")
        comboBox1.Items.Add("S2")
        comboBox1.Items.Add("S3")
        Select Case rfid.Session
            Case NRfidApi.SESSION_TYPE.S0
                ' Setting SelectedIndex raises SelectedIndexChanged, which writes the same session
                ' back to the reader.
                comboBox1.SelectedIndex = 0
                Exit Select
            Case NRfidApi.SESSION_TYPE.S1
                comboBox1.SelectedIndex = 1
                Exit Select
            Case NRfidApi.SESSION_TYPE.S2
                comboBox1.SelectedIndex = 2
                Exit Select
            Case NRfidApi.SESSION_TYPE.S3
                comboBox1.SelectedIndex = 3
                Exit Select
            Case Else
                ' A session the reader reports outside S0 to S3 cannot be shown in the combo, so
                ' the combo is disabled.
                comboBox1.Enabled = False
                Exit Select
        End Select


        comboBox2.Items.Add("A")
        comboBox2.Items.Add("B")
        comboBox2.Items.Add("AB")
        Select Case rfid.InventoryTarget
            Case NRfidApi.INVENTORIED_STATE.A
                comboBox2.SelectedIndex = 0
                Exit Select
            Case NRfidApi.INVENTORIED_STATE.B
                comboBox2.SelectedIndex = 1
                Exit Select
            Case NRfidApi.INVENTORIED_STATE.AB
                comboBox2.SelectedIndex = 2
                Exit Select
            Case Else
                ' A target other than A, B or AB likewise disables the combo.
                comboBox2.Enabled = False
                Exit Select
        End Select


        Dim i As Integer = 0
        For i = 1 To 24
            comboBox3.Items.Add(i.ToString())
        Next
        Dim nPower As UInteger = 0
        Dim nLevel As UInteger = 0


        ' Power
        nPower = rfid.MaxPwr
        Debug.WriteLine("nPower:" & nPower.ToString())
        nLevel = rfid.PowerLevel
        ' A reported maximum of zero is treated as 300, which becomes a top power of 30.
        If nPower = 0 Then _
            nPower = 300

        Dim szMaxPower As String = nPower.ToString()
        ' Keeps the first two digits of a three-digit MaxPwr, so 300 gives "30", 285 gives "28"
        ' and 270 gives "27". MaxPwr must have at least three digits, or Remove throws.
        szMaxPower = szMaxPower.Remove(2, 1)
        If szMaxPower = "30" Then
            For j As Integer = 25 To 30
                comboBox3.Items.Add(j.ToString())
            Next
            m_nMaxPower = 30
        ElseIf szMaxPower = "28" Then
            For j As Integer = 25 To 28
                comboBox3.Items.Add(j.ToString())
            Next
            m_nMaxPower = 28
        ElseIf szMaxPower = "27" Then
            For j As Integer = 25 To 27
                comboBox3.Items.Add(j.ToString())
            Next
            m_nMaxPower = 27
        ElseIf szMaxPower = "24" Then
            m_nMaxPower = 24
        Else
            For j As Integer = 25 To 30
                comboBox3.Items.Add(j.ToString())
            Next
            m_nMaxPower = 30
        End If
        ' PowerLevel is counted down from the maximum, so the combo shows m_nMaxPower minus it.
        ' With a maximum of 30 and a PowerLevel of 5, it shows 25.
        comboBox3.Text = (m_nMaxPower - rfid.PowerLevel).ToString()
        Dim szFirmwareVersion As String = rfid.FirmwareVersion
        numericUpDown1.Value = rfid.QValue

        ' Set the callback function. When a command is started, the callback 
        ' function will be excuted.
        rfid.SetCallback(New NRfidApi.RfidCallbackProc(AddressOf rfidCallbackProc))

        ' Create a HashTable to store TagInfo data type;
        htTags = New Hashtable()
        ' Create a queue to store strings that  show tag messages; the callback enqueues while the
        ' dequeue thread dequeues, so it is synchronized.
        qTags = Queue.Synchronized(New Queue())
        ' Set a AutoResetEvent;
        eventStartDequeue = New AutoResetEvent(False)
        ' Set bool variable exitThread equala false;
        exitThread = False
        ' Begin a thread to excute a function named " threadDequeueProcess" 
        threadDequeue = New Thread(AddressOf threadDequeueProc)
        ' As a background thread, it does not keep the process alive on exit.
        threadDequeue.IsBackground = True
        threadDequeue.Start()
    End Sub

    Private Sub Form1_Closing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        If sysService Is Nothing = False Then
            sysService.Dispose()
            sysService = Nothing
        End If
        ' Stop inventory if it's running.
        If rfid Is Nothing = False Then
            If rfid.IsRunning() Then
                rfid.Stop()
            End If

            ' Close the connection.
            rfid.Close()
            ' Power Off rfid reader.
            rfid.PowerOff()
            rfid = Nothing
        End If

        ' Exit the inventory thread.
        If threadDequeue Is Nothing = False Then
            ' The flags are set before the event is signalled, so the woken thread drains the queue
            ' and leaves both loops, even when the stop reply came after rfid was cleared.
            exitThread = True
            isRunning = False
            ' Wake up the thread
            eventStartDequeue.Set()
            ' Waits for the dequeue thread to finish before the event it waits on is closed below.
            threadDequeue.Join()
            threadDequeue = Nothing
        End If

        If eventStartDequeue Is Nothing = False Then
            eventStartDequeue.Close()
            eventStartDequeue = Nothing
        End If
    End Sub

    Public Sub rfidCallbackProc(ByVal cbData As NRfidApi.RFIDCALLBACKDATA)
        ' The same null-filled buffer, sized 1024 plus one, is handed to GetResult on every
        ' callback.
        Dim pBuf As String = New String(ChrW(0), 1024 + 1)
        ' Once Closing sets rfid to Nothing, any late callbacks are ignored.
        If rfid Is Nothing Then _
            Return
        rfid.GetResult(pBuf, cbData.CallbackType, cbData.wParam, cbData.lParam)

        ' If it's inventory mode, enqueue the string;
        If cbData.CallbackType = NRfidApi.RFID_CALLBACK_TYPE.MULTI_READ Then
            qTags.Enqueue(pBuf)
        ElseIf pBuf.StartsWith("Multi Read Stop") Then ' Keep the run flag equals false after getting stop inventory message.
            ' Clearing the flag lets the dequeue loop drain what is left in the queue, then leave
            ' and re-enable the buttons.
            isRunning = False
            Debug.WriteLine("Reply : " + pBuf)
        End If
    End Sub


    ' Index and read count of a tag shown in the listview
    Public Structure TagInfo
        ''' <summary>
        ''' This is the row position in listView1 and must match the order in which rows were added.
        ''' </summary>
        Public index As Integer ' Index of a listview item
        Public count As Integer ' list item's count
    End Structure

    Public Shared exitThread As Boolean = False
    Public Shared isRunning As Boolean = False

    Public Sub threadDequeueProc()

        Debug.WriteLine("+++ threadDequeueProc ")

        Dim strItemBuff As String = String.Empty
        Dim tagData As String = String.Empty
        Dim info As TagInfo
        ' Loop untill exit flag is true;
        While exitThread = False

            ' Waiting for the event, meanwhile the thread is blocked until the bool variable "isRunning" is true;
            eventStartDequeue.WaitOne()

            ' Dequque and append the string;
            While (qTags.Count > 0 Or isRunning)
                ' While an inventory runs and nothing is queued, the loop polls every millisecond
                ' instead of leaving.
                If (qTags.Count < 1) Then
                    Thread.Sleep(1)
                    Continue While
                End If
                strItemBuff = CStr(qTags.Dequeue())

                If (Not String.IsNullOrEmpty(strItemBuff)) Then
                    ' GetResult writes into a buffer prefilled with nulls, and the tag text is
                    ' everything before the first null.
                    tagData = strItemBuff.Substring(0, strItemBuff.IndexOf(ChrW(0)))

                    ' If the HashTable contains the tag that just read, count the tag and modify the listviw;
                    ' Do not contains the tag, add the tag to the list and notify to add a item to the listview;
                    If htTags.Contains(tagData) Then
                        info = CType(htTags(tagData), TagInfo)
                        info.count += 1
                        htTags(tagData) = info
                        ' BeginInvoke calls run in the order they were posted, so this update
                        ' always comes after the Add that created the row.
                        Me.BeginInvoke(New delegateModifyListViewItem(AddressOf ModifyListViewItem), New Object() {info.index, info.count})
                    Else
                        info = New TagInfo()
                        ' The new tag's index is the hashtable count before Add, which is the row
                        ' the item will take in the listview. This holds only while tags are added
                        ' in the same order and the table and the list are cleared together.
                        info.index = htTags.Count
                        info.count = 1
                        htTags.Add(tagData, info)
                        ' Add a new list view item;
                        Dim Item As New ListViewItem(tagData)
                        Item.SubItems.Add(info.count.ToString())
                        Me.BeginInvoke(New delegateAddListViewItem(AddressOf AddListViewItem), New Object() {Item})
                    End If
                Else
                    Thread.Sleep(1)
                    Continue While
                End If

            End While
            ' Runs once per inventory, after the stop message arrives and the queue is empty.
            Me.BeginInvoke(New delegateSetButtons(AddressOf SetButtons), New Object() {True})
        End While


        Debug.WriteLine("--- threadDequeueProc ")
    End Sub

    Public Delegate Sub delegateModifyListViewItem(ByVal index As Integer, ByVal count As Integer)
    Public Delegate Sub delegateAddListViewItem(ByVal item As ListViewItem)
    Public Delegate Sub delegateSetButtons(ByVal enable As Boolean)

    Public Sub ModifyListViewItem(ByVal index As Integer, ByVal count As Integer)
        listView1.Items(index).SubItems(1).Text = count.ToString()
    End Sub

    Public Sub AddListViewItem(ByVal lvItem As ListViewItem)
        listView1.Items.Add(lvItem)
    End Sub

    Public Sub SetButtons(ByVal enable As Boolean)
        btnClear.Enabled = enable
        btnRead.Enabled = enable
        btnWrite.Enabled = enable
        btnLock.Enabled = enable
        btnKill.Enabled = enable
        If enable Then
            btnInventory.Text = "Start inventory"
        Else
            btnInventory.Text = "Stop inventory"
        End If
    End Sub

    Public Function GetSelectedTag() As String
        If listView1.SelectedIndices.Count < 1 Then _
            Return String.Empty

        Dim iSelect As Integer = listView1.SelectedIndices(0)
        Return listView1.Items(iSelect).Text
    End Function

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If htTags Is Nothing Then _
            Return
        ' Clears the table, the queue and the list together, so the next tag gets index 0 on an
        ' empty list and the stored indices stay in line with the rows.
        htTags.Clear()
        qTags.Clear()
        listView1.Items.Clear()
    End Sub

    Private Sub btnInventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInventory.Click
        If rfid Is Nothing Then _
            Return

        ' The button caption doubles as the running state and is switched by SetButtons.
        If (btnInventory.Text.Equals("Start inventory")) Then
            result = rfid.ReadEpc(False, NRfidApi.RFID_READ_TYPE.AUTO_MODE, Nothing)
            If result <> NRfidApi.RFID_RESULT.OK Then
                MessageBox.Show("ReadEpc : " + result.ToString())
                Return
            End If

            ' This must be set before the event is signalled, or the dequeue loop could find an
            ' empty queue with the flag false and end at once.
            isRunning = True
            ' Set the existent buttons enabled.
            SetButtons(False)
            ' Notify the thread to start dequeue.
            eventStartDequeue.Set()
        Else
            result = rfid.Stop()
            If result <> NRfidApi.RFID_RESULT.OK Then
                MessageBox.Show("Stop : " + result.ToString())
            End If
        End If

    End Sub

    Private Sub btnKill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKill.Click
        If rfid Is Nothing Then _
            Return

        Dim dr As DialogResult = New frmKill(GetSelectedTag()).ShowDialog()
    End Sub

    Private Sub btnWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWrite.Click
        If rfid Is Nothing Then _
            Return

        Dim dr As DialogResult = New frmWrite(GetSelectedTag()).ShowDialog()
    End Sub

    Private Sub btnLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLock.Click
        If rfid Is Nothing Then _
            Return

        Dim dr As DialogResult = New frmLock(GetSelectedTag()).ShowDialog()
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        If rfid Is Nothing Then _
            Return

        Dim dr As DialogResult = New frmRead(GetSelectedTag()).ShowDialog()
    End Sub

    ' Event that occurs when the Combo control is modified.
    Private Sub comboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboBox1.SelectedIndexChanged
        ' Unlike the button handlers, this does not check rfid, so it relies on the reader having
        ' been created.
        Select Case comboBox1.SelectedIndex
            Case 0
                rfid.Session = NRfidApi.SESSION_TYPE.S0
                Exit Select
            Case 1
                rfid.Session = NRfidApi.SESSION_TYPE.S1
                Exit Select
            Case 2
                rfid.Session = NRfidApi.SESSION_TYPE.S2
                Exit Select
            Case 3
                rfid.Session = NRfidApi.SESSION_TYPE.S3
                Exit Select
        End Select
    End Sub

    ' Event that occurs when the Combo control is modified.
    Private Sub comboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboBox2.SelectedIndexChanged
        Select Case comboBox2.SelectedIndex
            Case 0
                rfid.InventoryTarget = NRfidApi.INVENTORIED_STATE.A
                Exit Select
            Case 1
                rfid.InventoryTarget = NRfidApi.INVENTORIED_STATE.B
                Exit Select
            Case 2
                rfid.InventoryTarget = NRfidApi.INVENTORIED_STATE.AB
                Exit Select
        End Select
    End Sub

    ' Event that occurs when the Combo control is modified.
    Private Sub comboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboBox3.SelectedIndexChanged
        ' String to UInteger
        Dim nValue As UInteger = CUInt(comboBox3.Text)
        Debug.WriteLine("Value : " + nValue.ToString())
        ' This is the inverse of the mapping used at load: choosing 25 with a maximum of 30 sets
        ' PowerLevel to 5. The items only go up to m_nMaxPower, so a listed choice never makes
        ' this unsigned subtraction negative.
        rfid.PowerLevel = (m_nMaxPower - nValue)
    End Sub
    ' Event that occurs when the Q value is modified.
    Private Sub numericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numericUpDown1.ValueChanged
        If rfid Is Nothing Then _
            Return
        rfid.QValue = Convert.ToUInt32(numericUpDown1.Value)
    End Sub

    Public Shared Sub Main()

        Application.Run(My.Forms.Form1)
    End Sub
End Class
