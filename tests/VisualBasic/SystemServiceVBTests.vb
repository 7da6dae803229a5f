Imports SystemService_VB

Public Class SystemServiceVBTests

    ''' <summary>
    ''' Here the boxes come from the constructor rather than from Show (the "nothing" test collects
    ''' four of them from New), so only construction runs under Answering.
    ''' </summary>
    Private Shared Function Open() As Form1
        Dim form As Form1 = Nothing
        Answering(Sub() form = New Form1())
        form.Show()
        Return form
    End Function

    ''' <summary>A tap on a check box, which toggles it as a person's would.</summary>
    Private Shared Sub Tap(ByVal form As Form1, ByVal name As String)
        ' Calling OnClick directly toggles the check box and raises Click, just as a real tap
        ' does; setting Checked alone would not raise Click.
        [Call](Field(Of CheckBox)(form, name), "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Function Spinners(ByVal form As Form1) As Decimal()
        Return {Field(Of NumericUpDown)(form, "nudTurnOffDevice").Value, Field(Of NumericUpDown)(form, "nudTurnOffBacklight").Value, Field(Of NumericUpDown)(form, "nudBacklightBrightness").Value}
    End Function

    <Fact>
    Public Sub DeviceIdIsShown()
        UseData("system-service")
        Dim form = Open()
        Assert.Equal("TEST-0042", Field(Of TextBox)(form, "tbxDeviceID").Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub WiFiAndBluetoothPowerIsReadAndSwitched()
        UseData("system-service")
        Dim form = Open()
        Assert.True(Field(Of CheckBox)(form, "chkWiFi").Checked)
        Assert.False(Field(Of CheckBox)(form, "chkBluetooth").Checked)
        ' Each tap switches the radio's power; reopening the form on the same data folder reads
        ' the new states back.
        Tap(form, "chkWiFi")
        Tap(form, "chkBluetooth")
        form.Close()
        form = Open()
        Assert.False(Field(Of CheckBox)(form, "chkWiFi").Checked)
        Assert.True(Field(Of CheckBox)(form, "chkBluetooth").Checked)
        form.Close()
    End Sub

    <Fact>
    Public Sub VibratorAndFlashLightReachTheDevice()
        UseData("system-service")
        Dim form = Open()
        Using log As New TraceLog()
            Tap(form, "chkVibrator")
            Tap(form, "chkFlashLight")
            Tap(form, "chkFlashLight")
            ' Each tap traces one call, and the second flashlight tap turns the light off again.
            Assert.Equal({"SetVibratorEnable True", "EnableFlashLight True", "EnableFlashLight False"}, log.Lines)
        End Using
        form.Close()
    End Sub

    <Fact>
    Public Sub EachPowerSourceKeepsItsOwnTimeoutsAndBrightness()
        UseData("system-service")
        Dim form = Open()
        ' Mode 0 starts at 180, 30 and 60. Switching to mode 1 shows its own 900, 120 and 100, and
        ' switching back restores the edited 300, 45 and 70, so each mode keeps a separate set of
        ' values.
        Assert.Equal(New Decimal() {180, 30, 60}, Spinners(form))
        Field(Of NumericUpDown)(form, "nudTurnOffDevice").Value = 300
        Field(Of NumericUpDown)(form, "nudTurnOffBacklight").Value = 45
        Field(Of NumericUpDown)(form, "nudBacklightBrightness").Value = 70
        Field(Of ComboBox)(form, "cbxMode").SelectedIndex = 1
        Assert.Equal(New Decimal() {900, 120, 100}, Spinners(form))
        Field(Of ComboBox)(form, "cbxMode").SelectedIndex = 0
        Assert.Equal(New Decimal() {300, 45, 70}, Spinners(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub SettingsWrittenGoBackToTheirLinesOfTheSettingsFile()
        Dim folder = UseData("system-service")
        Dim form = Open()
        Field(Of NumericUpDown)(form, "nudTurnOffDevice").Value = 300
        Field(Of NumericUpDown)(form, "nudBacklightBrightness").Value = 70
        form.Close()
        ' Closing the form writes the values into settings.txt. The header line stays first, the
        ' digit after each name is the mode index, and mode 1's Suspend1 keeps its value of 900.
        Dim lines = System.IO.File.ReadAllLines(System.IO.Path.Combine(folder, "settings.txt"))
        Assert.StartsWith("# <setting>=<value>", lines(0))
        Assert.Contains("Suspend0=300", lines)
        Assert.Contains("Brightness0=70", lines)
        Assert.Contains("Suspend1=900", lines)
    End Sub

    <Fact>
    Public Sub KeypadStatusIsReadAndWrittenUnderItsOwnName()
        UseData("system-service")
        Dim form = Open()
        ' The keypad combo starts on "Upper case"; choosing index 0 traces the lower-case status
        ' being written.
        Assert.Equal("Upper case", Field(Of ComboBox)(form, "cbxKeypadStatus").Text)
        Using log As New TraceLog()
            Field(Of ComboBox)(form, "cbxKeypadStatus").SelectedIndex = 0
            Assert.Equal({"KBD KEY_LOWER_CASE"}, log.Lines)
        End Using
        form.Close()
    End Sub

    <Fact>
    Public Sub SoftResetAndSuspendReachTheDevice()
        UseData("system-service")
        Dim form = Open()
        Using log As New TraceLog()
            Field(Of Button)(form, "btnSoftReset").PerformClick()
            Field(Of Button)(form, "btnEnterSuspendState").PerformClick()
            ' Each button traces exactly one call, in the order the buttons were clicked.
            Assert.Equal({"SoftReset", "EnterSuspendState"}, log.Lines)
        End Using
        form.Close()
    End Sub

    <Fact>
    Public Sub HardwareOptionListShowsTheModules()
        UseData("system-service")
        Dim form = Open()
        Dim boxes = Answering(Sub() Field(Of Button)(form, "btnHWOptions").PerformClick())
        ' The box lists all twelve modules, one per line, each line ending in CrLf, including the
        ' last one.
        Assert.Equal({"Barcode : Available" & vbCrLf & "Bluetooth : Available" & vbCrLf & "Camera : ---" & vbCrLf & "FingerPrint : ---" & vbCrLf &
            "GPS : ---" & vbCrLf & "RFID HF : ---" & vbCrLf & "Modem : ---" & vbCrLf & "MSR : ---" & vbCrLf & "Printer : ---" & vbCrLf &
            "SmartCard : ---" & vbCrLf & "RFID UHF : ---" & vbCrLf & "WiFi : Available" & vbCrLf}, boxes)
        form.Close()
        ' Closing the form sets sysService back to Nothing.
        Assert.Null(form.sysService)
    End Sub

    <Fact>
    Public Sub UnitWithoutModulesOrSettingsReportsEachFailedRead()
        UseData("nothing")
        Dim form As Form1 = Nothing
        Dim boxes = Answering(Sub() form = New Form1())
        ' Without data, the constructor reports each of the four failed reads in this order.
        Assert.Equal({"SuspendReadTimeoutValue : SYSSVC_RESULT_EFAIL", "BacklightReadTimeoutValue : SYSSVC_RESULT_EFAIL",
            "BacklightReadBrightness : SYSSVC_RESULT_EFAIL", "GetKBDStatus : SYSSVC_RESULT_EFAIL"}, boxes)
        ' Without data, the WiFi and Bluetooth boxes stay disabled, and sysService stays Nothing.
        Assert.False(Field(Of CheckBox)(form, "chkWiFi").Enabled)
        Assert.False(Field(Of CheckBox)(form, "chkBluetooth").Enabled)
        Assert.Null(form.sysService)
        form.Close()
    End Sub
End Class
