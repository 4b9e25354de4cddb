' Form1's jobs, each run on the drive service's stand-in with a drive table of the test's own.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so each test gets its own random
    ''' temp folder for the drive table and images, and Dispose deletes that folder.
    ''' </summary>
    Private ReadOnly strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' Holds the text of each message box that Answering closed, in the order the timer found them.
    ''' </summary>
    Private ReadOnly lstMessages As New List(Of String)
    Private frm As Form1

    Private Sub Start(ByVal ParamArray strDrives() As String)
        Dim strTable As String = Path.Combine(strDir, "drives.txt")
        File.WriteAllLines(strTable, strDrives)
        Environment.SetEnvironmentVariable("VCDAPI_DRIVES", strTable)
        frm = New Form1
        frm.Show()
    End Sub

    ' Runs the action, answering each dialog it opens: the file dialog with strImage, a message
    ' box with eAnswer, after noting its text.
    Private Sub Answering(ByVal action As Action, Optional ByVal strImage As String = "", Optional ByVal eAnswer As DialogResult = DialogResult.Yes)
        ' A Windows Forms timer ticks only while a message loop runs, which includes the loop of a
        ' modal dialog the action opens. Every 100 ms it answers all modal forms open at that
        ' moment.
        Dim tmAnswer As New Timer With {.Interval = 100}
        AddHandler tmAnswer.Tick,
            Sub()
                ' ToArray takes a copy of the list first, because closing a dialog changes
                ' Application.OpenForms during the loop.
                For Each dlg As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                    ' A message box is recognised by its type name, and its text is read by
                    ' reflection from the non-public field msgbox_text. Setting DialogResult
                    ' closes the modal form with that answer.
                    If dlg.GetType().Name = "MessageBoxForm" Then
                        lstMessages.Add(CStr(dlg.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)))
                        dlg.DialogResult = eAnswer
                    Else
                        ' Any other modal form is taken to be the file dialog. The path goes into
                        ' its editable combo box, and the button whose text is Open (ignoring the
                        ' & mnemonic) is clicked.
                        dlg.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strImage
                        dlg.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                    End If
                Next
            End Sub
        tmAnswer.Start()
        Try
            action()
        Finally
            ' Disposing the timer in Finally stops it from answering dialogs in later steps, even
            ' when the action throws.
            tmAnswer.Dispose()
        End Try
    End Sub

    Private Function NewImage() As String
        Dim strImage As String = Path.Combine(strDir, "MyDisc.iso")
        File.WriteAllText(strImage, "")
        Return strImage
    End Function

    Private Function Entries() As String()
        Return frm.cbVCDDrives.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub StartListsVirtualDrivesAndBurnersOnly()
        Start("D physical", "E virtual", "G burner")
        ' Each entry reads "letter - (kind): (image)". The physical drive D stays hidden because
        ' checkShowPhysical is unchecked, and the first entry is selected.
        Assert.Equal({"E - (Virtual Drive): (No image inserted)", "G - (Virtual Burner): (No image inserted)"}, Entries())
        Assert.Equal(0, frm.cbVCDDrives.SelectedIndex)
    End Sub

    <Fact>
    Public Sub StartWithNoDrivesDisablesTheDriveControls()
        ' Start runs inside Answering because an empty table makes the form show a message box
        ' while it starts.
        Answering(Sub() Start())
        Assert.Equal({"No virtual drives found!"}, lstMessages)
        ' Or on Booleans is false only when all four controls are disabled.
        Assert.False(frm.cbVCDDrives.Enabled Or frm.btInsert.Enabled Or frm.btEject.Enabled Or frm.btMMode.Enabled)
        frm.checkShowPhysical.Checked = True
        Assert.Empty(Entries())
    End Sub

    <Fact>
    Public Sub StartWithPhysicalDrivesOnlyListsThemOnRequest()
        Start("D physical")
        Assert.Empty(Entries())
        Assert.False(frm.btInsert.Enabled Or frm.btEject.Enabled Or frm.btMMode.Enabled)
        frm.checkShowPhysical.Checked = True
        Assert.Equal({"D - (Physical): (No image inserted)"}, Entries())
        ' Once the physical drive is listed, Insert and Eject become enabled, while music mode is
        ' not checked here.
        Assert.True(frm.btInsert.Enabled And frm.btEject.Enabled)
    End Sub

    <Fact>
    Public Sub ShowPhysicalDrivesAddsAndRemovesThem()
        Start("D physical", "E virtual")
        frm.checkShowPhysical.Checked = True
        Assert.Equal({"D - (Physical): (No image inserted)", "E - (Virtual Drive): (No image inserted)"}, Entries())
        frm.checkShowPhysical.Checked = False
        Assert.Equal({"E - (Virtual Drive): (No image inserted)"}, Entries())
    End Sub

    <Fact>
    Public Sub MusicModeIsEnabledForBurnersOnly()
        Start("E virtual", "G burner")
        Assert.False(frm.btMMode.Enabled)
        ' Index 1 is the burner G, since E is listed first in the table.
        frm.cbVCDDrives.SelectedIndex = 1
        Assert.True(frm.btMMode.Enabled)
        frm.cbVCDDrives.SelectedIndex = 0
        Assert.False(frm.btMMode.Enabled)
    End Sub

    <Fact>
    Public Sub InsertShowsTheImageOrTheFailure()
        Start("D physical", "E virtual")
        Dim strImage As String = NewImage()
        ' The delegate is bound to this form's button. The dialog is answered with the image path,
        ' and the selected drive is E.
        Answering(AddressOf frm.btInsert.PerformClick, strImage)
        Assert.Empty(lstMessages)
        Assert.Equal({"E - (Virtual Drive): (MyDisc)"}, Entries())

        frm.checkShowPhysical.Checked = True
        Assert.Equal({"D - (Physical): (No image inserted)", "E - (Virtual Drive): (MyDisc)"}, Entries())
        Answering(AddressOf frm.btInsert.PerformClick, strImage)
        Assert.Matches("^Failed to insert '" + Text.RegularExpressions.Regex.Escape(strImage) + "' in drive D: EC=[1-9][0-9]*!$", Assert.Single(lstMessages))
    End Sub

    <Fact>
    Public Sub EjectEmptiesTheDriveOnceAnsweredYes()
        Start("E virtual")
        ' An empty drive gives only a notice, with no confirmation question.
        Answering(AddressOf frm.btEject.PerformClick)
        Assert.Equal({"Drive E: is already empty!"}, lstMessages)

        Answering(AddressOf frm.btInsert.PerformClick, NewImage())
        ' Clearing here leaves only the eject prompts to be checked below.
        lstMessages.Clear()
        ' Answering No leaves the image mounted, but the question is still recorded, which is why
        ' two identical prompts are expected.
        Answering(AddressOf frm.btEject.PerformClick, eAnswer:=DialogResult.No)
        Assert.Equal({"E - (Virtual Drive): (MyDisc)"}, Entries())
        Answering(AddressOf frm.btEject.PerformClick)
        Assert.Equal({"Eject virtual CD from drive E: ?", "Eject virtual CD from drive E: ?"}, lstMessages)
        Assert.Equal({"E - (Virtual Drive): (No image inserted)"}, Entries())
    End Sub

    <Fact>
    Public Sub MusicModeOnABurnerSucceeds()
        Start("E virtual", "G burner")
        frm.cbVCDDrives.SelectedIndex = 1
        ' For a burner, no message box is expected, and the selection stays on G.
        Answering(AddressOf frm.btMMode.PerformClick)
        Assert.Empty(lstMessages)
        Assert.Equal("G - (Virtual Burner): (No image inserted)", frm.cbVCDDrives.SelectedItem)
    End Sub

    <Fact>
    Public Sub CloseClosesTheForm()
        Start("E virtual")
        frm.btClose.PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' frm may still be Nothing if a test fails before Start creates it.
        frm?.Dispose()
        Directory.Delete(strDir, True)
    End Sub
End Class
