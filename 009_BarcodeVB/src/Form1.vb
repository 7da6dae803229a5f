' A form that drives a barcode scanner and lists each read. On load it queries the hardware,
' closes a running emulator window, opens the scanner and registers barcodeCallbackProc. Trigger
' keys and the Start/Stop buttons start or stop scanning, in raw mode when chkRaw is checked. The
' callback adds a row with the data and type, then optionally vibrates and plays a sound. The
' barcode and sysSvc fields are shared across these handlers, and Closing stops and closes the
' scanner before disposing sysSvc.
Imports System.Threading
Imports NSysSvcApi
Imports NBarcodeApi
Imports _Native

Partial Public Class Form1

    ''' <summary>
    ''' Key values that start and stop scanning, compared with e.KeyValue in OnKeyDown and OnKeyUp.
    ''' It is filled only after Open succeeds. Each entry is an Integer, so Contains matches the
    ''' Integer KeyValue by value.
    ''' </summary>
    Public specifiedKeys As ArrayList = Nothing
    ''' <summary>
    ''' Set from the hardware options. It decides whether the light combo boxes get real choices and
    ''' whether chkRaw stays enabled.
    ''' </summary>
    Public is2DScanner As Boolean = False

    Public Const title As String = "Barcode Example"
    ''' <summary>
    ''' Nothing until Form1_Load creates it. Every handler checks for Nothing before using it, and
    ''' Closing resets it to Nothing.
    ''' </summary>
    Public barcode As BarcodeApi = Nothing

    Public Sub New()
        '
        ' Required for Windows Form Designer support.
        '
        InitializeComponent()

        '
        ' Additional constructor initialization goes here.
        '
    End Sub

    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(My.Forms.Form1)
    End Sub

    ''' <summary>
    ''' Shared so that vibratorCallbackProc, which runs on a thread-pool thread, can read it. It
    ''' stays Nothing when no barcode hardware is reported, or after closing.
    ''' </summary>
    Public Shared sysSvc As SysSvcApi = Nothing
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Debug.WriteLine(">>> Form1_Load Start ")
        Me.Text = title
        If Utils.IsWinCE Then
            Me.Menu = Nothing
            Me.listView1.Location = New Point(0, 0)
        End If
        sysSvc = New SysSvcApi()
        Dim hwOpts As New HW_OPTIONS()
        sysSvc.GetHardwareOptions(hwOpts)
        ' With no scanner, the service is released and barcode is never created, so the button and
        ' light handlers return early.
        If hwOpts.Barcode = HW_TYPE_BARCODE.NONE Then
            sysSvc.Dispose()
            sysSvc = Nothing
            MessageBox.Show("Barcode is not found!")
        Else
            ' Only these two types count as 2D. Any other type that is not NONE takes the 1D
            ' branch.
            If hwOpts.Barcode = HW_TYPE_BARCODE.BARCODE_MOTO_2D Or hwOpts.Barcode = HW_TYPE_BARCODE.BARCODE_NEWLAND_2D Then
                Debug.WriteLine(">>> Form1_Load is2DScanner true")
                is2DScanner = True
            Else
                Debug.WriteLine(">>> Form1_Load is2DScanner false")
                is2DScanner = False
            End If
            Dim hwnd = Utils.FindWindow(BarcodeEmulatorInfo.WindowClass, BarcodeEmulatorInfo.WindowTitle)
            If hwnd <> IntPtr.Zero Then
                ' Sending the emulator's close ID shuts it down before this
                ' form opens the scanner.
                Utils.SendMessage(hwnd, Utils.WM_COMMAND, BarcodeEmulatorInfo.CloseID, 0)
            End If

            barcode = New BarcodeApi()
            Dim ret As BARCODE_RESULT = barcode.Open()
            ' NONE means success. Otherwise the result name is shown, and neither the callback nor
            ' the trigger keys are set up.
            If ret <> BARCODE_RESULT.NONE Then
                MessageBox.Show(ret.ToString())
            Else
                barcode.SetCallback(New BarcodeApi.BARCODECALLBACK(AddressOf barcodeCallbackProc))

                ' The first six keys come from the Keys enum and the last six are raw key codes.
                ' All of them trigger a hold-to-scan.
                specifiedKeys = New ArrayList()
                specifiedKeys.Add(Convert.ToInt32(Keys.F7))
                specifiedKeys.Add(Convert.ToInt32(Keys.F8))
                specifiedKeys.Add(Convert.ToInt32(Keys.F9))
                specifiedKeys.Add(Convert.ToInt32(Keys.F10))
                specifiedKeys.Add(Convert.ToInt32(Keys.F11))
                specifiedKeys.Add(Convert.ToInt32(Keys.F19))
                specifiedKeys.Add(Convert.ToInt32(239))
                specifiedKeys.Add(Convert.ToInt32(240))
                specifiedKeys.Add(Convert.ToInt32(242))
                specifiedKeys.Add(Convert.ToInt32(243))
                specifiedKeys.Add(Convert.ToInt32(211))
                specifiedKeys.Add(Convert.ToInt32(210))

                ' Setting SelectedIndex raises SelectedIndexChanged. Because barcode is already
                ' assigned, that handler writes the value just read back through SetLeaveLightsOn.
                ' Index 0 means off and 1 means on.
                If is2DScanner Then
                    cbxLeaveLightOn.Items.Add("Be flashed on and off")
                    cbxLeaveLightOn.Items.Add("Always on")
                    Dim leaveLightsOn = False
                    barcode.GetLeaveLightsOn(leaveLightsOn)
                    If leaveLightsOn Then
                        cbxLeaveLightOn.SelectedIndex = 1
                    Else
                        cbxLeaveLightOn.SelectedIndex = 0
                    End If

                    ' SelectedIndex goes straight to SetScanningLightsMode, so this item order is
                    ' the mode mapping. Index 3 selects both, and the change event applies it at
                    ' once.
                    cbxLightMode.Items.Add("Neither aimers nor illumination")
                    cbxLightMode.Items.Add("Illumination only")
                    cbxLightMode.Items.Add("Aimers only")
                    cbxLightMode.Items.Add("Both aimers and illumination")
                    cbxLightMode.SelectedIndex = 3
                Else
                    ' Selecting index 0 on these placeholder items still fires the change
                    ' handlers. As a result SetLeaveLightsOn(False) and SetScanningLightsMode(0)
                    ' are still called on a 1D scanner.
                    cbxLeaveLightOn.Items.Add("LeaveLightOn not supported")
                    cbxLeaveLightOn.SelectedIndex = 0

                    cbxLightMode.Items.Add("LightMode not supported")
                    cbxLightMode.SelectedIndex = 0

                    chkRaw.Enabled = False

                    cbxLeaveLightOn.Enabled = False
                    cbxLightMode.Enabled = False

                End If
                ' Lets the form's OnKeyDown and OnKeyUp see trigger keys even when a child control
                ' has focus.
                Me.KeyPreview = True
                Debug.WriteLine("<<< Form1_Load End ")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scanning is stopped before the scanner is closed. sysSvc is disposed last, and
    ''' vibratorCallbackProc checks it for Nothing first.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Debug.WriteLine(">>> Form1_Closing Start ")

        If barcode IsNot Nothing Then
            If barcode.IsOpened() Then
                Debug.WriteLine(">>> Form1_Closing barcode Close ")
                barcode.Stop()
                barcode.Close()
                Debug.WriteLine("<<< Form1_Closing barcode Close ")
            End If
            barcode = Nothing
        End If

        If sysSvc IsNot Nothing Then
            sysSvc.Dispose()
            sysSvc = Nothing
        End If

        Debug.WriteLine("<<< Form1_Closing End ")

    End Sub
    ''' <summary>
    ''' Pressing a trigger key starts a scan and releasing it stops the scan (see OnKeyUp). chkRaw
    ''' is read on each event to pick the call pair. MyBase.OnKeyDown runs for every key.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If specifiedKeys.Contains(e.KeyValue) Then
            If barcode IsNot Nothing Then
                If chkRaw.Checked Then
                    barcode.StartScanRawData()
                Else
                    barcode.Start()
                End If
            End If

        End If

        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If specifiedKeys.Contains(e.KeyValue) Then
            If barcode IsNot Nothing Then
                If chkRaw.Checked Then
                    barcode.StopScanRawData()
                Else
                    barcode.Stop()
                End If
            End If
        End If

        MyBase.OnKeyUp(e)
    End Sub

    ''' <summary>
    ''' Runs on the thread pool, so the 250 ms pulse does not hold up the barcode callback. The
    ''' shared field is read once into svc so the check and the calls use the same reference.
    ''' </summary>
    Public Sub vibratorCallbackProc(ByVal obj As Object)
        Dim svc As SysSvcApi = sysSvc
        If svc Is Nothing Then
            Return
        End If

        svc.SetVibratorEnable(True)
        System.Threading.Thread.Sleep(250)
        svc.SetVibratorEnable(False)
    End Sub

    ''' <summary>
    ''' Called through the delegate registered in Form1_Load after a read. It fills fixed-size
    ''' buffers, formats the result and appends one list row.
    ''' </summary>
    Public Sub barcodeCallbackProc()
        Debug.WriteLine(">>> barcodeCallbackProc Start")

        ' VB array bounds are inclusive, so this holds 4097 bytes (indexes 0 to 4096). The hex
        ' loop reads indexes 0 through count - 1.
        Dim bytes(4096) As Byte
        Dim i As Integer = 0
        Dim count As Integer = 0

        ' Null-filled strings act as output buffers of 4097 and 11 characters. In decoded mode
        ' each one is cut at its first Chr(0) after the call.
        Dim lvData As String = New String(Chr(0), 4097)
        Dim lvType As String = New [String](Chr(0), 4097)
        Dim lvSymbologyId As [String] = New [String](Chr(0), 11)
        If barcode Is Nothing Then
            Return
        End If

        If (chkRaw.Checked) Then
            ' count gives the number of valid bytes. Each byte becomes two uppercase hex digits;
            ' for example, bytes 0x41, 0x0A display as "410A".
            Dim ret = barcode.GetBarcodeRawData(bytes, count, lvType, lvSymbologyId)
            lvData = String.Empty
            i = 0
            While (i < count)
                lvData += String.Format("{0:X2}", bytes(i))
                i += 1
            End While
        Else

            Debug.WriteLine(">> GetBarcodeData Start")
            barcode.GetBarcodeData(lvData, lvType, lvSymbologyId)
            Debug.WriteLine("<<< GetBarcodeData End")

            ' Keeps only the text before the first null. For example, "ABC" followed by nulls
            ' becomes "ABC".
            lvData = lvData.Substring(0, lvData.IndexOf(Chr(0)))
            lvType = lvType.Substring(0, lvType.IndexOf(Chr(0)))
            lvSymbologyId = lvSymbologyId.Substring(0, lvSymbologyId.IndexOf(Chr(0)))

        End If

        Debug.WriteLine(">>> ListViewItem Start")
        ' The row number is the current count plus one, so numbering restarts at 1 after btnClear
        ' empties the list. The symbology ID is read but not shown.
        Dim listViewItem As New ListViewItem(Convert.ToString(listView1.Items.Count + 1))
        listViewItem.SubItems.Add(lvData)
        listViewItem.SubItems.Add(lvType)
        listView1.Items.Add(listViewItem)
        listView1.EnsureVisible(listView1.Items.Count - 1)
        Debug.WriteLine("<<< ListViewItem End")

        ' Queued rather than called inline, so the sleep in vibratorCallbackProc does not block
        ' this method.
        If chkVibrator.Checked Then
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf vibratorCallbackProc))
        End If
        If chkSound.Checked Then
            Utils.PlaySound("\Windows\Success.wav")
        End If

        Debug.WriteLine("<<< barcodeCallbackProc End")
    End Sub
    Private Sub cbxLightMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxLightMode.SelectedIndexChanged
        If barcode Is Nothing Then
            Return
        End If
        barcode.SetScanningLightsMode(cbxLightMode.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Only index 1 turns the lights on. Index 0, or any other index, turns them off.
    ''' </summary>
    Private Sub cbxLeaveLightOn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxLeaveLightOn.SelectedIndexChanged
        If barcode Is Nothing Then
            Return
        End If

        If cbxLeaveLightOn.SelectedIndex = 1 Then
            barcode.SetLeaveLightsOn(True)
        Else
            barcode.SetLeaveLightsOn(False)
        End If
    End Sub

    ''' <summary>
    ''' Stops in whichever mode chkRaw shows now, matching the pairing used by OnKeyUp.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If barcode Is Nothing Then
            Debug.WriteLine("<<< btnStop_Click barcode Nothing")
            Return
        End If
        If chkRaw.Checked Then
            barcode.StopScanRawData()
        Else
            barcode.Stop()
        End If

    End Sub

    ''' <summary>
    ''' Besides emptying the list, this restarts the row numbering used in barcodeCallbackProc.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        listView1.Items.Clear()
    End Sub

    ''' <summary>
    ''' Chooses the same start call as OnKeyDown, based on chkRaw.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Debug.WriteLine(">>> btnStart_Click barcode Start")
        If barcode Is Nothing Then
            Debug.WriteLine("<<< btnStart_Click barcode Nothing")
            Return
        End If

        If chkRaw.Checked Then
            barcode.StartScanRawData()
        Else
            barcode.Start()
        End If
        Debug.WriteLine("<<< btnStart_Click barcode End")
    End Sub

End Class
