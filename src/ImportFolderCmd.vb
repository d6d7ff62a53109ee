' Implements a WorkSite client command that opens a folder-import dialog for the folder selected
' in the client. The host passes the selection to Initialize, calls Update to decide whether the
' menu item is active, and calls Execute when it is chosen. Update and Execute both read the same
' "SelectedFolderObject" context item, so Initialize has to come first. The constructor fixes the
' menu text, shortcut, title and icon that the accessors return. Execute opens an append-mode log,
' reads registry settings, stores the resolved folder and its Unicode setting in the shared
' iFolder and AllowUnicodeData, then shows the dialog and closes the log.
Option Compare Text

Imports System.IO
Imports Com.Interwoven.WorkSite.iManage
Imports System.Windows

Public Class ImportFolderCmd
    Implements Com.Interwoven.Worksite.iManExt.ICommand

    ' Accelerator flags
    Private Const AccelVirtKey As Integer = &H10000
    Private Const AccelNoInvert As Integer = &H20000
    Private Const AccelShift As Integer = &H40000
    Private Const AccelControl As Integer = &H80000
    Private Const AccelAlt As Integer = &H100000

    '= Private variable decalarations for command propertie
    Private mAccelerator As Integer
    Private mBitmap As IntPtr
    ''' <summary>
    ''' Set only by Initialize, so it is Nothing until the host calls it; Update's lookup then
    ''' throws and the command stays grayed.
    ''' </summary>
    Private mContext As Com.Interwoven.Worksite.iManExt.IContextItems
    Private mHelpFile As String
    Private mHelpID As String
    Private mHelpText As String
    Private mMenuText As String
    Private mName As String
    Private mOptions As Integer
    Private mStatus As Com.Interwoven.Worksite.iManExt.CommandStatus
    Private mSubCommands As Com.Interwoven.Worksite.iManExt.ICommands
    Private mTitle As String
    Private mType As Com.Interwoven.Worksite.iManExt.CommandType


    Public Sub New()
        'Performed when the class is initialized
        On Error GoTo Error_Handler
        ' This must match the entry the installer adds to the client's Commands registry values,
        ' "SolnoTra.ImportFolderCmd,".
        Name = "SolnoTra.ImportFolderCmd"
        Title = "Imports Documents from folders and subfolders"
        ' The modifier flags sit above the low 16 bits that hold the key code, so Ctrl+V packs as
        ' &H10000 + &H80000 + 86 = &H90056.
        Accelerator = AccelVirtKey + AccelControl + Asc("V")
        Type = Com.Interwoven.Worksite.iManExt.CommandType.nrStandardCommand
        Status = Com.Interwoven.Worksite.iManExt.CommandStatus.nrDefaultStatus
        ' The tab puts "Ctrl+V" in the menu's shortcut column; it is only a label, and the key
        ' itself comes from Accelerator.
        MenuText = "Import Folders and Docs" & vbTab & "Ctrl+V"
        HelpText = "Imports all documents from a folder including subfolders" & vbCrLf & "Imports all documents from a folder including subfolders"
        ' Loads an icon embedded as a resource in this type's assembly and namespace. If the
        ' resource is absent, the error handler exits quietly, leaving mBitmap at IntPtr.Zero
        ' while the text properties are already set.
        Dim temp As New System.Drawing.Bitmap(Me.GetType(), "tornefen16.bmp")
        ' GetHbitmap creates a separate GDI handle, so disposing the managed bitmap afterwards
        ' does not invalidate the handle that Bitmap returns.
        mBitmap = temp.GetHbitmap
        temp.Dispose()
Error_Handler_Exit:
        Exit Sub
Error_Handler:
        Resume Error_Handler_Exit
    End Sub

    Public Property Accelerator() As Integer Implements Com.Interwoven.Worksite.iManExt.ICommand.Accelerator
        Get
            Accelerator = mAccelerator
        End Get
        Set(ByVal value As Integer)
            mAccelerator = value
        End Set
    End Property

    Public Property Bitmap() As Object Implements Com.Interwoven.Worksite.iManExt.ICommand.Bitmap
        Get
            Bitmap = mBitmap
        End Get
        Set(ByVal value As Object)
            mBitmap = value
        End Set
    End Property

    Public ReadOnly Property Context() As Com.Interwoven.Worksite.iManExt.ContextItems Implements Com.Interwoven.Worksite.iManExt.ICommand.Context
        Get
            Context = mContext
        End Get
    End Property

    Public Sub Execute() Implements Com.Interwoven.Worksite.iManExt.ICommand.Execute
        Dim dlgImport As frmImport
        Dim strAppDataFolder As String
        Dim strLogFileName As String

        ' The log folder sits under the AppData path taken from the environment and is created
        ' when missing, so AppendText can open the file inside it.
        strAppDataFolder = Environ("Appdata") & "\LandeRen"
        strLogFileName = "SolnoTraLog.txt"

        Try
            ' Under Option Compare Text this comparison ignores case, so "y" also enables logging.
            ' A missing Log value yields the default "Y". A missing key makes GetValue return
            ' Nothing, which compares as an empty string, so logging is off.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\IXRIRIX Logic\LandeRen\", "Log", "Y") = "Y" Then
                bolLog = True
            Else
                bolLog = False
            End If

            If Not System.IO.Directory.Exists(strAppDataFolder) Then
                System.IO.Directory.CreateDirectory(strAppDataFolder)
            End If

            If System.IO.File.Exists(strAppDataFolder & "\" & strLogFileName) Then
                ' AppendText opens the file for appending and creates it when absent, so each run
                ' adds to the same log.
                flog = System.IO.File.AppendText(strAppDataFolder & "\" & strLogFileName)
            Else
                flog = System.IO.File.AppendText(strAppDataFolder & "\" & strLogFileName)
            End If
            WriteLog(flog, bolLog, "*************** Processing Started *******************")
            WriteLog(flog, bolLog, "IXRIRIX Import Folders version : " & GetType(ImportFolderCmd).Assembly.GetName.Version.Major & "." & GetType(ImportFolderCmd).Assembly.GetName.Version.Minor & "." & GetType(ImportFolderCmd).Assembly.GetName.Version.Revision)
            ' Any value other than the expected key switches to trial mode and shows the notice
            ' before the import dialog, including a missing value or a missing key.
            If Not My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\IXRIRIX Logic\LandeRen\", "LicenseKey", "") = "<LICENSE_KEY>" Then
                bolTrial = True
                WriteLog(flog, bolLog, "Running in Trial Mode")
                Dim frm As New frmTrial
                frm.ShowDialog()
                frm.Dispose()
            End If
            ' This must run before IsUnicodeAllowed, which reads the session through this folder.
            ' A shortcut is resolved to its folder, as in Update.
            iFolder = mContext.Item("SelectedFolderObject")
            If iFolder.ObjectType.ObjectType = imObjectType.imTypeFolderShortcut Then iFolder = CType(iFolder, IManFolderShortcut).Resolve()
            ' False when the session has no Unicode option or its configuration cannot be read.
            AllowUnicodeData = IsUnicodeAllowed(iFolder.Database.Session)
            dlgImport = New frmImport()
            ' A missing value defaults to "Y", so each button shows unless its setting is present
            ' and not "Y"; a missing key returns Nothing and hides both buttons.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\IXRIRIX Logic\LandeRen\", "ShowAmendButton", "Y") = "Y" Then
                dlgImport.btnAmendAppMapping.Visible = True
            Else
                dlgImport.btnAmendAppMapping.Visible = False
            End If
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\IXRIRIX Logic\LandeRen\", "ShowAdvancedButton", "Y") = "Y" Then
                dlgImport.btnAdvanced.Visible = True
            Else
                dlgImport.btnAdvanced.Visible = False
            End If
            ' ShowDialog blocks until the dialog closes, so the log stays open for everything the
            ' dialog does.
            dlgImport.ShowDialog()
            dlgImport.Dispose()
        Catch ex As Exception
            ' Only the message of any failure above is logged, and the finish line and log close
            ' below still run.
            WriteLog(flog, bolLog, ex.Message)
        End Try
        WriteLog(flog, bolLog, "*************** Processing Finished *******************")
        ' Closing flushes the log. Clearing flog makes the next Execute reopen it. flog is Nothing
        ' when an error came before the log was opened.
        If flog IsNot Nothing Then flog.Close()
        flog = Nothing
    End Sub

    ''' <summary>
    ''' Scans the session configuration for the first entry named "ALLOW UNICODE DATA". A value of
    ''' "N", in any case, gives False, and any other value gives True. When nothing matches or
    ''' reading throws, the initial False stands.
    ''' </summary>
    Private Function IsUnicodeAllowed(ByVal pSess As IManSession) As Boolean
        Dim iCount As Integer
        IsUnicodeAllowed = False
        Try
            For iCount = 1 To pSess.ConfigurationData.Count
                If pSess.ConfigurationData.ItemByIndex(iCount).Name.ToUpper = "ALLOW UNICODE DATA" Then
                    If pSess.ConfigurationData.ItemByIndex(iCount).Value.ToUpper = "N" Then
                        IsUnicodeAllowed = False
                    Else
                        IsUnicodeAllowed = True
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Function

    Public Property HelpFile() As String Implements Com.Interwoven.Worksite.iManExt.ICommand.HelpFile
        Get
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property HelpID() As Integer Implements Com.Interwoven.Worksite.iManExt.ICommand.HelpID
        Get
            HelpID = mHelpID
        End Get
        Set(ByVal value As Integer)
            mHelpID = value
        End Set
    End Property

    Public Property HelpText() As String Implements Com.Interwoven.Worksite.iManExt.ICommand.HelpText
        Get
            HelpText = mHelpText
        End Get
        Set(ByVal value As String)
            mHelpText = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the host's context, which Update and Execute both query for the selected folder.
    ''' </summary>
    Public Sub Initialize(ByVal Context As Com.Interwoven.Worksite.iManExt.ContextItems) Implements Com.Interwoven.Worksite.iManExt.ICommand.Initialize
        mContext = Context
    End Sub

    Public Property MenuText() As String Implements Com.Interwoven.Worksite.iManExt.ICommand.MenuText
        Get
            MenuText = mMenuText
        End Get
        Set(ByVal value As String)
            mMenuText = value
        End Set
    End Property

    Public Property Name() As String Implements Com.Interwoven.Worksite.iManExt.ICommand.Name
        Get
            Name = mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Options() As Integer Implements Com.Interwoven.Worksite.iManExt.ICommand.Options
        Get
            Options = mOptions
        End Get
        Set(ByVal value As Integer)
            mOptions = value
        End Set
    End Property

    Public Property Status() As Integer Implements Com.Interwoven.Worksite.iManExt.ICommand.Status
        Get
            Status = mStatus
        End Get
        Set(ByVal value As Integer)
            mStatus = value
        End Set
    End Property

    Public Property SubCommands() As Com.Interwoven.Worksite.iManExt.Commands Implements Com.Interwoven.Worksite.iManExt.ICommand.SubCommands
        Get
            SubCommands = mSubCommands
        End Get
        Set(ByVal value As Com.Interwoven.Worksite.iManExt.Commands)
            mSubCommands = value
        End Set
    End Property

    Public Property Title() As String Implements Com.Interwoven.Worksite.iManExt.ICommand.Title
        Get
            Title = mTitle
        End Get
        Set(ByVal value As String)
            mTitle = value
        End Set
    End Property

    Public Property Type() As Com.Interwoven.Worksite.iManExt.CommandType Implements Com.Interwoven.Worksite.iManExt.ICommand.Type
        Get
            Type = mType
        End Get
        Set(ByVal value As Com.Interwoven.Worksite.iManExt.CommandType)
            mType = value
        End Set
    End Property

    Public Sub Update() Implements Com.Interwoven.Worksite.iManExt.ICommand.Update
        ' Starting grayed means any exception below, such as a missing context item, leaves the
        ' command disabled.
        mStatus = Com.Interwoven.Worksite.iManExt.CommandStatus.nrGrayedCommand
        Try
            iFolder = mContext.Item("SelectedFolderObject")
            'If the Folder object is Short cut then mFolder object needs to resolved so that the correct one is shown
            If iFolder.ObjectType.ObjectType = Com.Interwoven.WorkSite.iManage.imObjectType.imTypeFolderShortcut Then
                ' Resolving the shortcut makes the permission check run on the target folder, not
                ' on the shortcut object.
                iFolder = CType(iFolder, Com.Interwoven.WorkSite.iManage.IManFolderShortcut).Resolve()
            End If
            ' Active only where the user may add subfolders to the selected folder.
            If iFolder.SubFolders.IsOperationAllowed(Com.Interwoven.WorkSite.iManage.imFoldersOp.imAddFoldersOp) Then
                mStatus = Com.Interwoven.Worksite.iManExt.CommandStatus.nrActiveCommand
            Else
                mStatus = Com.Interwoven.Worksite.iManExt.CommandStatus.nrGrayedCommand
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
