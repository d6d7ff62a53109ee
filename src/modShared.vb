Option Compare Text
Imports Com.Interwoven.WorkSite.iManage

''' <summary>
''' State and helpers shared by the command, the import dialog and the application list editor.
''' </summary>
Module modShared
    ' The log that Execute opens and closes, and whether the Log setting turns it on.
    Public flog As System.IO.StreamWriter
    Public bolLog As Boolean
    ' Set by Execute when the licence key is not valid; btnOK then refuses runs over 50 files.
    Public bolTrial As Boolean
    ' The WorkSite folder the user selected. LocateFolder may replace a shortcut by its target.
    Public iFolder As IManFolder
    Public AllowUnicodeData As Boolean
    ' Run-wide counters, reset by btnOK.
    Public lngTotalFileCount As Long
    Public lngTotalFailedFileCount As Long
    Public rootfolder As IManFolder

    ''' <summary>
    ''' Writes one line with the date and time, only when logging is on and the log is open.
    ''' </summary>
    Public Sub WriteLog(ByVal fWriter As System.IO.StreamWriter, ByVal bolLogOn As Boolean, ByVal strText As String)
        If bolLogOn = True And fWriter IsNot Nothing Then
            fWriter.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & strText)
        End If
    End Sub

    ''' <summary>
    ''' Adds the number of files in strPath to lngFiles, and those of all its subfolders when
    ''' bolSubFolders is True.
    ''' </summary>
    Public Sub GetDirectorySize(ByVal strPath As String, ByRef lngFiles As Long, ByVal bolSubFolders As Boolean)
        lngFiles += System.IO.Directory.GetFiles(strPath).Length
        If bolSubFolders = True Then
            For Each strFolder As String In System.IO.Directory.GetDirectories(strPath)
                GetDirectorySize(strFolder, lngFiles, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' strExts holds "ext,TYPE[,CLASS[:SUBCLASS]]" entries joined by "|". Each entry's TYPE must be a
    ''' document type of the database; the first that is not is shown to the user and gives False.
    ''' </summary>
    Public Function AppCodesValid(ByVal idb As IManDatabase, ByVal strExts As String) As Boolean
        Dim AppData() As String
        Dim strAppCode As String
        Dim iTypes As IManDocumentTypes
        AppCodesValid = True
        For Each strEntry As String In strExts.Split("|"c)
            If strEntry <> "" Then
                AppData = Split(strEntry, ",")
                strAppCode = If(UBound(AppData) > 0, AppData(1), "")
                iTypes = idb.SearchDocumentTypes(strAppCode, imSearchAttributeType.imSearchExactMatch, True)
                If iTypes.Count = 0 OrElse iTypes.ItemByName(strAppCode) Is Nothing Then
                    WriteLog(flog, bolLog, "Invalid application code " & strAppCode & " for extension " & AppData(0))
                    MsgBox("Application: " & strAppCode & " for extension " & AppData(0) & " is invalid in database: " & idb.Name)
                    Return False
                End If
            End If
        Next
    End Function
End Module
