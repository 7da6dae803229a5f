Imports Barcode_VB

Public Class BarcodeVBTests

    ''' <summary>
    ''' The data folder is chosen before the form is built because the form looks for the scanner as
    ''' it shows; Answering presses OK on any box that opens, so Show never blocks.
    ''' </summary>
    Private Shared Function Open(ByVal data As String) As Form1
        UseData(data)
        Dim form As New Form1()
        Answering(Sub() form.Show())
        Return form
    End Function

    Private Shared Function List(ByVal form As Form1) As ListView
        Return Field(Of ListView)(form, "listView1")
    End Function

    <Fact>
    Public Sub NoScannerSaysSo()
        UseData("nothing")
        Dim form As New Form1()
        ' With the "nothing" data, showing the form opens exactly one box and leaves barcode as
        ' Nothing.
        Dim boxes = Answering(Sub() form.Show())
        Assert.Equal({"Barcode is not found!"}, boxes)
        Assert.Null(form.barcode)
        form.Close()
    End Sub

    <Fact>
    Public Sub StartButtonScansARowAndClearEmptiesTheList()
        Dim form = Open("barcode")
        Using log As New TraceLog()
            Field(Of Button)(form, "btnStart").PerformClick()
            ' The row only appears once messages have been pumped, so the test polls with WaitFor
            ' instead of checking right after the click.
            Assert.True(WaitFor(Function() List(form).Items.Count = 1))
            Dim row = List(form).Items(0)
            Assert.Equal({"1", "ABC", "CODE128"}, {row.Text, row.SubItems(1).Text, row.SubItems(2).Text})
            ' The vibrator call is traced at some point after the row appears, so it gets its own
            ' wait.
            Assert.True(WaitFor(Function() log.Lines.Contains("SetVibratorEnable False")))
        End Using
        Field(Of Button)(form, "btnStop").PerformClick()
        Field(Of Button)(form, "btnClear").PerformClick()
        Assert.Empty(List(form).Items)
        form.Close()
        ' Closing the form sets barcode back to Nothing, which this line checks.
        Assert.Null(form.barcode)
    End Sub

    <Fact>
    Public Sub ScanKeyWithRawCheckedShowsEveryByteInHex()
        Dim form = Open("barcode")
        Field(Of CheckBox)(form, "chkRaw").Checked = True
        Field(Of CheckBox)(form, "chkVibrator").Checked = False
        ' A key down and key up of F8 starts a scan like the start button does; with the raw box
        ' checked, the data column holds hex digits instead of the decoded text.
        [Call](form, "OnKeyDown", New KeyEventArgs(Keys.F8))
        [Call](form, "OnKeyUp", New KeyEventArgs(Keys.F8))
        Assert.True(WaitFor(Function() List(form).Items.Count = 1))
        Assert.Equal("414243", List(form).Items(0).SubItems(1).Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub LightCombosReachTheScanner()
        Dim form = Open("barcode")
        Using log As New TraceLog()
            ' Setting SelectedIndex runs each combo's change handler, so each combo traces exactly
            ' one call, in the order the combos are set.
            Field(Of ComboBox)(form, "cbxLightMode").SelectedIndex = 2
            Field(Of ComboBox)(form, "cbxLeaveLightOn").SelectedIndex = 1
            Assert.Equal({"SetScanningLightsMode 2", "SetLeaveLightsOn True"}, log.Lines)
        End Using
        form.Close()
    End Sub
End Class
