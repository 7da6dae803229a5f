Imports NRfidApi
Imports RFID_VB

Public Class RFIDVBTests

    ''' <summary>
    ''' Inventory on the "rfidvb" data finds these two EPCs; tests compare them through Rows, which
    ''' sorts them.
    ''' </summary>
    Private Const Tag1 As String = "3000111122223333444455556666"
    Private Const Tag2 As String = "3000AAAABBBBCCCCDDDDEEEEFFFF"

    Private Shared Function Open() As Form1
        Dim form As New Form1()
        Answering(Sub() form.Show())
        Return form
    End Function

    Private Shared Function List(ByVal form As Form1) As ListView
        Return Field(Of ListView)(form, "listView1")
    End Function

    ''' <summary>
    ''' The row texts are sorted so that comparisons don't depend on the order in which the tags
    ''' were read.
    ''' </summary>
    Private Shared Function Rows(ByVal form As Form1) As String()
        Dim texts As New List(Of String)
        For Each item As ListViewItem In List(form).Items
            texts.Add(item.Text)
        Next
        texts.Sort()
        Return texts.ToArray()
    End Function

    ''' <summary>Runs an inventory until the field's tags are listed, then stops it.</summary>
    Private Shared Sub Inventory(ByVal form As Form1, ByVal tags As Integer)
        Dim button = Field(Of Button)(form, "btnInventory")
        button.PerformClick()
        ' The first click starts the inventory and the second stops it; waiting until the caption
        ' reads "Start inventory" again makes sure the stop has finished before the caller goes
        ' on.
        Assert.True(WaitFor(Function() List(form).Items.Count = tags))
        button.PerformClick()
        Assert.True(WaitFor(Function() button.Text = "Start inventory"))
    End Sub

    ''' <summary>
    ''' Each call starts from a fresh copy of the "rfidvb" data and selects only the row with the
    ''' given EPC, because the dialogs act on the selected tag.
    ''' </summary>
    Private Shared Function Chosen(ByVal epc As String) As Form1
        UseData("rfidvb")
        Dim form = Open()
        Inventory(form, 2)
        For Each item As ListViewItem In List(form).Items
            item.Selected = (item.Text = epc)
        Next
        Return form
    End Function

    ''' <summary>Opens a dialog with Form1's button, runs work on it once it shows, then closes it;
    ''' returns the texts of the boxes that opened, the dialog's caption first.</summary>
    Private Shared Function InDialog(ByVal form As Form1, ByVal button As String, ByVal work As Action(Of Form)) As List(Of String)
        ' Forms from any assembly other than Form1's are answered with OK at once. For a dialog
        ' from that assembly, work is posted with BeginInvoke so it runs inside the dialog's own
        ' modal loop. Returning None leaves the dialog open until work sets Cancel, which closes
        ' it. Because Answering records the dialog's text before work runs, the caption comes
        ' first in the returned list.
        Return Answering(Sub() Field(Of Button)(form, button).PerformClick(),
            Function(f, text)
                If f.GetType().Assembly IsNot GetType(Form1).Assembly Then Return DialogResult.OK
                f.BeginInvoke(New MethodInvoker(
                    Sub()
                        work(f)
                        f.DialogResult = DialogResult.Cancel
                    End Sub))
                Return DialogResult.None
            End Function)
    End Function

    ''' <summary>
    ''' listBox1 is where each dialog lists one line per result, so an empty array means nothing
    ''' reached it.
    ''' </summary>
    Private Shared Function Shown(ByVal dialog As Form) As String()
        Dim texts As New List(Of String)
        For Each item In Field(Of ListBox)(dialog, "listBox1").Items
            texts.Add(item.ToString())
        Next
        Return texts.ToArray()
    End Function

    <Fact>
    Public Sub NoUhfModuleOrNoReaderStopsTheStart()
        UseData("nothing")
        Dim form As New Form1()
        ' With the "nothing" data, showing the form reports the missing module, and rfid stays
        ' Nothing.
        Assert.Equal({"RFID is not found!"}, Answering(Sub() form.Show()))
        Assert.Null(Form1.rfid)
        form.Close()

        UseData("rfidvb-no-reader")
        form = New Form1()
        Using log As New TraceLog()
            ' When a module is present but Open fails, the form turns the power on and then off
            ' again, and the box shows the failing result.
            Assert.Equal({"Open : " & RFID_RESULT.FAIL.ToString()}, Answering(Sub() form.Show()))
            Assert.Equal({"RFID PowerOn", "RFID PowerOff"}, log.Lines)
        End Using
        form.Close()
    End Sub

    <Fact>
    Public Sub SettingsShowTheReadersAndChangesReachIt()
        UseData("rfidvb")
        Dim form = Open()
        Dim combo = Function(name As String) Field(Of ComboBox)(form, name)
        ' MaxPwr 285 lists powers up to 28; PowerLevel 3 counts down from it.
        Assert.Equal({"S1", "AB", "25", "28"}, {combo("comboBox1").Text, combo("comboBox2").Text, combo("comboBox3").Text, CStr(combo("comboBox3").Items(27))})
        ' Index 25 later shows "26" and index 27 shows "28", so each item i holds the power i+1,
        ' giving 28 items from 1 to 28.
        Assert.Equal(28, combo("comboBox3").Items.Count)
        Assert.Equal(6D, Field(Of NumericUpDown)(form, "numericUpDown1").Value)
        ' Each of these four changes reaches the reader; the second start below reads them back.
        combo("comboBox1").SelectedIndex = 3
        combo("comboBox2").SelectedIndex = 1
        combo("comboBox3").SelectedIndex = 25
        Field(Of NumericUpDown)(form, "numericUpDown1").Value = 9D
        form.Close()

        ' The reader kept them: the next start shows them.
        form = Open()
        ' Index 3 shows "S3", index 1 shows "B" and index 25 shows "26", which matches the
        ' item-to-power mapping above.
        Assert.Equal({"S3", "B", "26"}, {combo("comboBox1").Text, combo("comboBox2").Text, combo("comboBox3").Text})
        Assert.Equal(9D, Field(Of NumericUpDown)(form, "numericUpDown1").Value)
        form.Close()
    End Sub

    <Fact>
    Public Sub InventoryListsEachTagWithItsReadCount()
        UseData("rfidvb")
        Dim form = Open()
        Dim button = Field(Of Button)(form, "btnInventory")
        button.PerformClick()
        ' While the inventory runs, the caption flips to "Stop inventory" and Read is disabled;
        ' both come back after the stop.
        Assert.Equal("Stop inventory", button.Text)
        Assert.False(Field(Of Button)(form, "btnRead").Enabled)
        ' The wait requires the second row's count to reach at least 3, which shows that repeated
        ' reads of a tag raise its count instead of adding rows.
        Assert.True(WaitFor(Function() List(form).Items.Count = 2 AndAlso CInt(List(form).Items(1).SubItems(1).Text) >= 3))
        button.PerformClick()
        Assert.True(WaitFor(Function() button.Text = "Start inventory"))
        Assert.True(Field(Of Button)(form, "btnRead").Enabled)
        Assert.Equal({Tag1, Tag2}, Rows(form))
        Dim count = List(form).Items(0).SubItems(1).Text
        ' A condition that is always False turns WaitFor into a 300 ms pump; the unchanged count
        ' shows that no reads arrive after the stop.
        WaitFor(Function() False, 300)
        Assert.Equal(count, List(form).Items(0).SubItems(1).Text)

        ' Clear empties the list, and the next inventory fills it from the top again.
        Field(Of Button)(form, "btnClear").PerformClick()
        Assert.Empty(List(form).Items)
        Inventory(form, 2)
        Assert.Equal({Tag1, Tag2}, Rows(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub CloseDuringInventoryStopsItAndEndsTheDequeueThread()
        UseData("rfidvb")
        Dim form = Open()
        Field(Of Button)(form, "btnInventory").PerformClick()
        Assert.True(WaitFor(Function() List(form).Items.Count = 2))
        ' The thread is fetched before Close; it is no longer alive right after Close returns, so
        ' Close waits for it to end rather than only signalling it.
        Dim worker = Field(Of System.Threading.Thread)(form, "threadDequeue")
        form.Close()
        Assert.False(worker.IsAlive)
        Assert.Null(Form1.rfid)
    End Sub

    <Fact>
    Public Sub ReadShowsTheSelectedTagsMemory()
        Dim form = Chosen(Tag2)
        Dim lines As String() = Nothing
        Dim boxes = InDialog(form, "btnRead",
            Sub(dialog)
                ' The dialog is prefilled with the EPC of the row selected by Chosen.
                Assert.Equal(Tag2, Field(Of TextBox)(dialog, "tbxTargetTag").Text)
                ' With the dialog's default settings, the first read lists Tag2 without its first
                ' four hex digits.
                Field(Of Button)(dialog, "btnRead").PerformClick()
                ' The kill password preset reads the reserved bank from word 0.
                Field(Of ComboBox)(dialog, "cbxPreDefined").SelectedIndex = 2
                Field(Of Button)(dialog, "btnRead").PerformClick()
                lines = Shown(dialog)
            End Sub)
        ' Apart from the dialog's caption, neither read opened a box.
        Assert.Equal({"Read Example"}, boxes)
        ' The second line is the kill password that KillSilencesTheSelectedTag later accepts.
        Assert.Equal({"AAAABBBBCCCCDDDDEEEEFFFF", "11112222"}, lines)
        form.Close()
    End Sub

    <Fact>
    Public Sub WriteChangesTheSelectedTagsMemory()
        Dim form = Chosen(Tag1)
        Dim lines As String() = Nothing
        InDialog(form, "btnWrite",
            Sub(dialog)
                ' Write to memory bank index 3 starting at word pointer index 1; the read below
                ' starts at index 0 with word count index 3, which gives 16 hex digits, that is
                ' four 16-bit words.
                Field(Of ComboBox)(dialog, "cbxMemBank").SelectedIndex = 3
                Field(Of ComboBox)(dialog, "cbxWordPtr").SelectedIndex = 1
                Field(Of Button)(dialog, "btnWrite").PerformClick()
                lines = Shown(dialog)
            End Sub)
        Assert.Equal({RFID_RESULT.RFID_OK.ToString()}, lines)
        InDialog(form, "btnRead",
            Sub(dialog)
                Field(Of ComboBox)(dialog, "cbxMemBank").SelectedIndex = 3
                Field(Of ComboBox)(dialog, "cbxWordPtr").SelectedIndex = 0
                Field(Of ComboBox)(dialog, "cbxWordCnt").SelectedIndex = 3
                Field(Of Button)(dialog, "btnRead").PerformClick()
                lines = Shown(dialog)
            End Sub)
        ' The write reported success, and the read of the same bank shows these words.
        Assert.Equal({"0011414243446677"}, lines)
        form.Close()
    End Sub

    ''' <summary>Writes the selected tag's user memory in frmWrite with an access password.</summary>
    Private Shared Function WriteUser(ByVal form As Form1, ByVal password As String) As String()
        Dim lines As String() = Nothing
        InDialog(form, "btnWrite",
            Sub(dialog)
                Field(Of ComboBox)(dialog, "cbxMemBank").SelectedIndex = 3
                Field(Of TextBox)(dialog, "tbxAccessPassword").Text = password
                Field(Of Button)(dialog, "btnWrite").PerformClick()
                lines = Shown(dialog)
            End Sub)
        Return lines
    End Function

    <Fact>
    Public Sub LockNeedsTheAccessPasswordAndThenGuardsWrites()
        Dim form = Chosen(Tag2)
        Dim lines As String() = Nothing
        Dim boxes = InDialog(form, "btnLock",
            Sub(dialog)
                Field(Of CheckBox)(dialog, "chkUSER").Checked = True
                ' The first password is rejected as wrong and the second succeeds; each attempt
                ' adds one line to listBox1.
                Field(Of TextBox)(dialog, "tbxAccessPassword").Text = "00000000"
                Field(Of Button)(dialog, "btnAction").PerformClick()
                Field(Of TextBox)(dialog, "tbxAccessPassword").Text = "33334444"
                Field(Of Button)(dialog, "btnAction").PerformClick()
                lines = Shown(dialog)
            End Sub)
        Assert.Equal({"Lock Example"}, boxes)
        Assert.Equal({RFID_RESULT.RFID_ERROR_WRONG_PASSWORD.ToString(), RFID_RESULT.RFID_API_SUCCESS.ToString()}, lines)
        ' Once USER is locked, writing it without the password is refused, while the correct
        ' password still works.
        Assert.Equal({RFID_RESULT.RFID_ERROR_WRONG_PASSWORD.ToString()}, WriteUser(form, ""))
        Assert.Equal({RFID_RESULT.RFID_OK.ToString()}, WriteUser(form, "33334444"))
        form.Close()
    End Sub

    <Fact>
    Public Sub PermalockListsEachAreaAndCannotBeUnlocked()
        Dim form = Chosen(Tag1)
        Dim lines As String() = Nothing
        InDialog(form, "btnLock",
            Sub(dialog)
                ' Index 2 of cbxAction selects perma-lock, which the button caption confirms.
                Field(Of ComboBox)(dialog, "cbxAction").SelectedIndex = 2
                Assert.Equal("Do Perma-lock", Field(Of Button)(dialog, "btnAction").Text)
                Field(Of CheckBox)(dialog, "chkTID").Checked = True
                Field(Of CheckBox)(dialog, "chkUSER").Checked = True
                ' One perma-lock with both TID and USER checked gives one success line per checked
                ' area, so two lines.
                Field(Of Button)(dialog, "btnAction").PerformClick()
                Field(Of ComboBox)(dialog, "cbxAction").SelectedIndex = 1
                ' Running index 1 of cbxAction on the same areas gives a single FAIL, which is how
                ' the test shows a perma-locked area cannot be unlocked.
                Field(Of Button)(dialog, "btnAction").PerformClick()
                lines = Shown(dialog)
            End Sub)
        Dim ok = RFID_RESULT.RFID_API_SUCCESS.ToString()
        Assert.Equal({ok, ok, RFID_RESULT.FAIL.ToString()}, lines)
        ' After the perma-lock, a user write without a password fails with FAIL rather than with
        ' the wrong-password result that a plain lock gives.
        Assert.Equal({RFID_RESULT.FAIL.ToString()}, WriteUser(form, ""))
        form.Close()
    End Sub

    <Fact>
    Public Sub KillSilencesTheSelectedTag()
        Dim form = Chosen(Tag2)
        Dim lines As String() = Nothing
        InDialog(form, "btnKill",
            Sub(dialog)
                ' A wrong kill password is rejected before the correct one kills the tag.
                Field(Of TextBox)(dialog, "tbxKillPassword").Text = "22221111"
                Field(Of Button)(dialog, "btnKill").PerformClick()
                Field(Of TextBox)(dialog, "tbxKillPassword").Text = "11112222"
                Field(Of Button)(dialog, "btnKill").PerformClick()
                lines = Shown(dialog)
            End Sub)
        Assert.Equal({RFID_RESULT.RFID_ERROR_WRONG_PASSWORD.ToString(), RFID_RESULT.RFID_API_SUCCESS.ToString()}, lines)
        Field(Of Button)(form, "btnClear").PerformClick()
        ' After clearing the list, a new inventory finds only one tag, Tag1, which shows the
        ' killed tag no longer answers.
        Inventory(form, 1)
        Assert.Equal({Tag1}, Rows(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub EveryDialogRefusesAPasswordOfOtherThan8Digits()
        Dim form = Chosen(Tag2)
        Dim boxes As New List(Of String)
        ' The Kill dialog names its password box differently and the Lock dialog names its action
        ' button differently, so both names are chosen per dialog.
        For Each dialog In {"btnRead", "btnWrite", "btnLock", "btnKill"}
            Dim lines As String() = Nothing
            boxes.AddRange(InDialog(form, dialog,
                Sub(f)
                    Dim password = If(dialog = "btnKill", "tbxKillPassword", "tbxAccessPassword")
                    Dim button = If(dialog = "btnLock", "btnAction", dialog)
                    Field(Of TextBox)(f, password).Text = "1234"
                    Field(Of Button)(f, button).PerformClick()
                    lines = Shown(f)
                End Sub).Skip(1))
            ' The refusal happens before anything reaches the tag, so listBox1 stays empty.
            Assert.Empty(lines)
        Next
        ' "1234" is only 4 hex digits, that is 2 bytes, against the 4 bytes (8 digits) each
        ' message asks for; Kill complains about the kill password, and the other three dialogs
        ' about the access password.
        Assert.Equal({"Access password is 4 bytes", "Access password is 4 bytes", "Access password is 4 bytes", "Kill password is 4 bytes"}, boxes)
        form.Close()
    End Sub
End Class
