' Stand-in for the virtual drive service's API (a device driver, which can't be had here).
' Its drives come from a plain text table, one drive a line: its letter and its kind,
' physical, virtual or burner. The table is the file named by VCDAPI_DRIVES, else drives.txt
' beside this library. Mounts live in the Api object.

Public Class Api
    Private Const PATHID_NEWIMAGES = 8
    Private Const PROPERTY_DESCRIPTION = 2
    Private Const ERROR_NOT_VIRTUAL = 1
    Private Const ERROR_FILE_NOT_FOUND = 2
    Private Const ERROR_NOT_MOUNTED = 3

    Private ReadOnly strTablePath As String
    Private ReadOnly lstDrives As New List(Of KeyValuePair(Of Char, String))
    Private ReadOnly dictMounted As New Dictionary(Of Char, String)

    Public Sub New()
        strTablePath = Environment.GetEnvironmentVariable("VCDAPI_DRIVES")
        If String.IsNullOrEmpty(strTablePath) Then
            strTablePath = Path.Combine(Path.GetDirectoryName(GetType(Api).Assembly.Location), "drives.txt")
        End If
        For Each strLine As String In File.ReadAllLines(strTablePath)
            Dim strParts() As String = strLine.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If strParts.Length = 2 Then
                lstDrives.Add(New KeyValuePair(Of Char, String)(Char.ToUpperInvariant(strParts(0)(0)), strParts(1).ToLowerInvariant()))
            End If
        Next
    End Sub

    Private Function Letters(ByVal ParamArray strKinds() As String) As String
        Dim strResult As String = ""
        For Each kvDrive In lstDrives
            If strKinds.Length = 0 OrElse Array.IndexOf(strKinds, kvDrive.Value) >= 0 Then strResult += kvDrive.Key
        Next
        Return strResult
    End Function

    Public Function VCDGetKnownDrives() As String
        Return Letters()
    End Function

    Public Function VCDGetVCDDriveLetters() As String
        Return Letters("virtual", "burner")
    End Function

    Public Function VCDGetVCDBurnerDriveLetters() As String
        Return Letters("burner")
    End Function

    Public Function VCDGetVCDPath(ByVal iPathId As Integer) As String
        If iPathId <> PATHID_NEWIMAGES Then Return ""
        Return Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(strTablePath)), "Images")).FullName
    End Function

    Public Function VCDInsert(ByVal cDrive As Char, ByVal strFile As String, ByVal strOptions As String) As Integer
        If Not VCDGetVCDDriveLetters().Contains(cDrive) Then Return ERROR_NOT_VIRTUAL
        If Not File.Exists(strFile) Then Return ERROR_FILE_NOT_FOUND
        dictMounted(cDrive) = strFile
        Return 0
    End Function

    Public Function VCDGetMountedFileFromDrive(ByVal cDrive As Char) As String
        Dim strFile As String = Nothing
        If dictMounted.TryGetValue(cDrive, strFile) Then Return strFile
        Return ""
    End Function

    Public Function VCDEject(ByVal strDrive As String) As Integer
        If strDrive.Length <> 1 OrElse Not VCDGetVCDDriveLetters().Contains(strDrive(0)) Then Return ERROR_NOT_VIRTUAL
        If Not dictMounted.Remove(strDrive(0)) Then Return ERROR_NOT_MOUNTED
        Return 0
    End Function

    Public Function VCDGetImagePropertiesString(ByVal strFile As String, ByVal iPropertyId As Integer) As String
        If iPropertyId <> PROPERTY_DESCRIPTION Then Return ""
        Return Path.GetFileNameWithoutExtension(strFile)
    End Function

    Public Function InitMusicFileMode(ByVal iDriveCode As Integer) As Integer
        Return If(VCDGetVCDBurnerDriveLetters().Contains(ChrW(iDriveCode)), 1, 0)
    End Function
End Class
