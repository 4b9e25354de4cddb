' Lets the user pick a drive reported by the VCD API, insert an image file into it, eject it, or
' put a burner drive into music file mode. Form1_Load reads three drive-letter strings once, and
' FillVCDList builds one combo entry per known drive. ChangeListEntry rewrites a single entry
' after an insert, eject or mode change. Every entry begins with its drive letter, and each action
' reads that first character back from the selected item to choose its target drive.
Option Explicit

Public Class Form1
    Dim objAPI As New VCDAPILib.Api
    ''' <summary>
    ''' Each string holds one character per drive letter and is filled only at load, so Contains on
    ''' a Char is a membership test; for example, with strVCDDrives "EF", Contains("F"c) is True.
    ''' </summary>
    Dim strKnownDrives, strVCDDrives, strVCDBurner As String
    Dim bShowPhysical As Boolean

    Private Const STR_EMPTY_DRIVE = "No image inserted"
    Private Const STR_DRIVETYPE_VIRTUAL_DRIVE = "(Virtual Drive)"
    Private Const STR_DRIVETYPE_VIRTUAL_BURNER = "(Virtual Burner)"
    Private Const STR_DRIVETYPE_PHYSICAL = "(Physical)"

    Private Const VCD_PATHID_NEWIMAGES = 8 'Path to add new image files to the VCD service
    Private Const VCD_PROPERTY_DESCRIPTION = 2 'image property number for the VCD description

    Private Const VCD_ERROR_NONE = 0

    Private Const VCD_PATHID_LOCALIMAGES = 8

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub btInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInsert.Click
        Dim strSelectedImage As String
        Dim iSelectedIndex As Integer
        Dim strTargetVCDDrive As String
        Dim iRes As Integer
        Dim strVCDImagesPath As String

        ' The folder returned for this path id becomes the dialog's starting directory.
        strVCDImagesPath = objAPI.VCDGetVCDPath(VCD_PATHID_NEWIMAGES)
        OpenFileDialog1.Filter = "Virtual CDs|*.vc4;*.vc6;*.vc8;*.vc10|ISO Images|*.iso|All files|*.*"
        OpenFileDialog1.InitialDirectory = strVCDImagesPath

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            strSelectedImage = OpenFileDialog1.FileName
            iSelectedIndex = cbVCDDrives.SelectedIndex
            ' The entry text starts with the letter, as in "E - (Virtual Drive): (No image
            ' inserted)", so index 0 yields 'E'.
            strTargetVCDDrive = cbVCDDrives.SelectedItem.ToString
            iRes = objAPI.VCDInsert(strTargetVCDDrive(0), strSelectedImage, "")
            ' A zero return code means success; any other value is shown to the user as EC.
            If (iRes = VCD_ERROR_NONE) Then
                ' Only the selected entry is rewritten, so the new image's description appears
                ' while the list and selection stay as they are.
                ChangeListEntry(iSelectedIndex, strTargetVCDDrive(0))
            Else
                MsgBox("Failed to insert '" + strSelectedImage + "' in drive " + strTargetVCDDrive(0) + ": EC=" + CStr(iRes) + "!")
            End If
        End If
    End Sub

    Private Sub btEject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEject.Click
        Dim strVCDName As String
        Dim iRes As Integer
        Dim iSelectedIndex As Integer

        iSelectedIndex = cbVCDDrives.SelectedIndex
        Dim strTargetVCDDrive As String = cbVCDDrives.SelectedItem.ToString
        ' An empty returned path is taken to mean no image is mounted, and the eject is then
        ' refused.
        Dim strFileName As String = objAPI.VCDGetMountedFileFromDrive(strTargetVCDDrive(0))

        If strFileName.Length > 0 Then
            strVCDName = objAPI.VCDGetImagePropertiesString(strFileName, VCD_PROPERTY_DESCRIPTION)
            If MsgBox("Eject virtual CD from drive " + strTargetVCDDrive(0) + ": ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Here the letter is passed as a String through CStr, whereas the other calls pass
                ' the Char directly.
                iRes = objAPI.VCDEject(CStr(strTargetVCDDrive(0)))
                If (iRes = VCD_ERROR_NONE) Then
                    ChangeListEntry(iSelectedIndex, strTargetVCDDrive(0))
                Else
                    MsgBox("Failed to eject drive " + strTargetVCDDrive(0) + ": EC=" + CStr(iRes) + "!")
                End If
            End If
        Else
            MsgBox("Drive " + strTargetVCDDrive(0) + ": is already empty!")
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These lists are not re-read later, so drives added after load never appear.
        strKnownDrives = objAPI.VCDGetKnownDrives
        strVCDDrives = objAPI.VCDGetVCDDriveLetters
        strVCDBurner = objAPI.VCDGetVCDBurnerDriveLetters
        bShowPhysical = False

        ' With no known drives, every control is disabled and FillVCDList never runs, so the list
        ' stays empty.
        If strKnownDrives = "" Then
            cbVCDDrives.Enabled = False
            btInsert.Enabled = False
            btEject.Enabled = False
            btMMode.Enabled = False
            MsgBox("No virtual drives found!")
        Else
            FillVCDList()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the entry at iIndex in place rather than rebuilding the list, so the current
    ''' selection stays. iIndex must be the position of cDrive's entry.
    ''' </summary>
    Private Sub ChangeListEntry(ByVal iIndex As Integer, ByVal cDrive As Char)
        Dim strVCDName As String = STR_EMPTY_DRIVE
        Dim strVCDType As String
        ' This is the same empty-path test as in FillVCDList, so an empty drive shows
        ' STR_EMPTY_DRIVE.
        Dim strMountedFile As String = objAPI.VCDGetMountedFileFromDrive(cDrive)
        If strMountedFile.Length > 0 Then
            strVCDName = objAPI.VCDGetImagePropertiesString(strMountedFile, VCD_PROPERTY_DESCRIPTION)
        End If

        ' A letter in both the virtual and burner strings is a burner, one in the virtual string
        ' alone is a virtual drive, and anything else is physical, matching the rule in
        ' FillVCDList.
        If strVCDDrives.Contains(cDrive) Then
            If strVCDBurner.Contains(cDrive) Then
                strVCDType = STR_DRIVETYPE_VIRTUAL_BURNER
            Else
                strVCDType = STR_DRIVETYPE_VIRTUAL_DRIVE
            End If
        Else
            strVCDType = STR_DRIVETYPE_PHYSICAL
        End If

        cbVCDDrives.Items.Item(iIndex) = cDrive + " - " + strVCDType + ": (" + strVCDName + ")"
    End Sub

    Private Sub FillVCDList()
        Dim i As Integer
        Dim bIsVirtual As Boolean
        Dim strVCDName As String
        Dim strVCDType As String
        Dim strMountedFile As String

        cbVCDDrives.Items.Clear()

        ' The entries follow the order of the letters in strKnownDrives.
        For i = 0 To strKnownDrives.Length - 1
            bIsVirtual = False
            If strVCDDrives.Contains(strKnownDrives(i)) Then
                bIsVirtual = True
            End If

            ' Physical drives are listed only while the checkbox is set; virtual drives are always
            ' listed.
            If (bShowPhysical Or bIsVirtual) Then
                strVCDName = STR_EMPTY_DRIVE
                strMountedFile = objAPI.VCDGetMountedFileFromDrive(strKnownDrives(i))
                If strMountedFile.Length > 0 Then
                    strVCDName = objAPI.VCDGetImagePropertiesString(strMountedFile, VCD_PROPERTY_DESCRIPTION)
                End If

                If bIsVirtual Then
                    If strVCDBurner.Contains(strKnownDrives(i)) Then
                        strVCDType = STR_DRIVETYPE_VIRTUAL_BURNER
                    Else
                        strVCDType = STR_DRIVETYPE_VIRTUAL_DRIVE
                    End If
                Else
                    strVCDType = STR_DRIVETYPE_PHYSICAL
                End If

                ' For example, letter E in both strVCDDrives and strVCDBurner with nothing mounted
                ' gives "E - (Virtual Burner): (No image inserted)".
                cbVCDDrives.Items.Add(strKnownDrives(i) + " - " + strVCDType + ": (" + strVCDName + ")")
            End If
        Next i


        ' After Clear the index is -1, so setting it to 0 raises SelectedIndexChanged, which sets
        ' the Music Mode button for the first entry. An empty list leaves no drive to act on.
        If cbVCDDrives.Items.Count > 0 Then
            cbVCDDrives.SelectedIndex = 0
        Else
            btMMode.Enabled = False
        End If
        btInsert.Enabled = cbVCDDrives.Items.Count > 0
        btEject.Enabled = btInsert.Enabled

    End Sub

    Private Sub btMMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMMode.Click
        Dim strTargetVCDDrive As String
        Dim iSelectedIndex As Integer

        iSelectedIndex = cbVCDDrives.SelectedIndex
        strTargetVCDDrive = cbVCDDrives.SelectedItem.ToString
        ' This call takes the character code, so 'E' is passed as AscW = 69. Unlike the insert and
        ' eject calls, a zero return is treated as failure here.
        If objAPI.InitMusicFileMode(AscW(strTargetVCDDrive(0))) = 0 Then
            MsgBox("Failed to initialize sound file mode!")
        Else
            ChangeListEntry(iSelectedIndex, strTargetVCDDrive(0))
        End If
    End Sub

    Private Sub checkShowPhysical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkShowPhysical.CheckedChanged
        bShowPhysical = checkShowPhysical.Checked
        ' A rebuild moves the selection back to the first entry, whichever drive was chosen
        ' before.
        FillVCDList()
    End Sub

    Private Sub cbVCDDrives_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVCDDrives.SelectedIndexChanged
        Dim strTargetVCDDrive As String
        Dim bEnableMM As Boolean

        bEnableMM = False

        ' This relies on the same leading-letter layout of the entry text that the button handlers
        ' use.
        strTargetVCDDrive = cbVCDDrives.SelectedItem.ToString

        ' Music mode is offered only for letters in the burner string, so plain virtual drives and
        ' physical drives leave the button disabled.
        If strVCDBurner.Contains(strTargetVCDDrive(0)) Then
            bEnableMM = True
        End If

        btMMode.Enabled = bEnableMM
    End Sub
End Class
