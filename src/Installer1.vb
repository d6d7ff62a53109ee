' Setup-time installer that records the license key and registers the import command in the
' WorkSite clients' command lists. Install stores the LICENSEKEY setup parameter in the registry.
' It then puts the command's entry at the front of six Commands values: folder, workspace and tab
' menus under two client branches. Uninstall removes those entries and deletes the add-in's
' settings key. Each list edit reads the existing value, retries a "\Client\" path when the
' versioned path has nothing, and writes only when a list already exists.
Option Compare Text

''' <summary>
''' RunInstaller(True) lets installer tools find this class and run it during setup and removal.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class Installer1
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Dim strReg As String
        MyBase.Install(stateSaver)
        ' The stored value is what Execute later compares to decide whether to run in trial mode.
        strReg = Context.Parameters("LICENSEKEY")
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\IXRIRIX Logic\LandeRen\", "LicenseKey", strReg)
        InstallReg()
    End Sub

    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        MyBase.Commit(savedState)
    End Sub

    Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.Rollback(savedState)
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)

        UninstallReg()
    End Sub

    ''' <summary>
    ''' The entry must equal the Name set in the command's constructor, followed by the comma that
    ''' separates list items.
    ''' </summary>
    Public Sub InstallReg()
        UpdateRegBeginning("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Folder", "Commands", "SolnoTra.ImportFolderCmd,")
        UpdateRegBeginning("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Workspace", "Commands", "SolnoTra.ImportFolderCmd,")
        UpdateRegBeginning("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Tab", "Commands", "SolnoTra.ImportFolderCmd,")

        UpdateRegBeginning("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Folder", "Commands", "SolnoTra.ImportFolderCmd,")
        UpdateRegBeginning("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Workspace", "Commands", "SolnoTra.ImportFolderCmd,")
        UpdateRegBeginning("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Tab", "Commands", "SolnoTra.ImportFolderCmd,")
    End Sub
    Public Sub UninstallReg()
        RemoveFromReg("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Folder", "Commands", "SolnoTra.ImportFolderCmd,")
        RemoveFromReg("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Workspace", "Commands", "SolnoTra.ImportFolderCmd,")
        RemoveFromReg("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Tab", "Commands", "SolnoTra.ImportFolderCmd,")

        RemoveFromReg("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Folder", "Commands", "SolnoTra.ImportFolderCmd,")
        RemoveFromReg("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Workspace", "Commands", "SolnoTra.ImportFolderCmd,")
        RemoveFromReg("HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Tab", "Commands", "SolnoTra.ImportFolderCmd,")
        ' Runs after the menu lists are cleaned and removes the add-in's settings key, including
        ' the stored license and display options.
        DeleteRegKey("Software\IXRIRIX Logic", "LandeRen")
    End Sub


    ''' <summary>
    ''' Only the first occurrence is removed. Because strString carries its trailing comma,
    ''' "A,SolnoTra.ImportFolderCmd,B" becomes "A,B".
    ''' </summary>
    Public Sub RemoveFromReg(ByVal strKey As String, ByVal strValueName As String, ByVal strString As String)
        Dim strSearch As String
        strSearch = ""
        Try
            strSearch = My.Computer.Registry.GetValue(strKey, strValueName, "")
            ' A missing value returns "", and a missing key returns Nothing, which also equals "".
            ' Either case retries once with the first "\8.0\" replaced by "\Client\".
            If strSearch = "" Then
                strKey = Replace(strKey, "\8.0\", "\Client\", 1, 1)
                strSearch = My.Computer.Registry.GetValue(strKey, strValueName, "")
            End If
            ' When neither path holds a list there is nothing to remove, and the registry is left
            ' untouched.
            If Not strSearch = "" Then
                strSearch = Replace(strSearch, strString, "", 1, 1)
                My.Computer.Registry.SetValue(strKey, strValueName, strSearch)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub DeleteRegKey(ByVal strKey As String, ByVal strSubKey As String)
        Try
            ' DeleteSubKey refuses a key that still has subkeys, and a missing parent makes
            ' OpenSubKey return Nothing. Either error is caught, leaving the key in place.
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strKey, True).DeleteSubKey(strSubKey)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any existing entry is stripped and then prepended, so repeated installs keep one entry at
    ''' the front. For example, "X,SolnoTra.ImportFolderCmd,Y" becomes
    ''' "SolnoTra.ImportFolderCmd,X,Y".
    ''' </summary>
    Public Sub UpdateRegBeginning(ByVal strKey As String, ByVal strValueName As String, ByVal strCmdString As String)
        Dim strSearch As String
        strSearch = ""
        Try
            strSearch = My.Computer.Registry.GetValue(strKey, strValueName, "")
            If strSearch = "" Then
                ' strKey is reassigned so that the later SetValue writes to whichever path the
                ' list was found on.
                strKey = Replace(strKey, "\8.0\", "\Client\", 1, 1)
                strSearch = My.Computer.Registry.GetValue(strKey, strValueName, "")
            End If

            ' Nothing is written when neither path holds a list, so the entry is never created
            ' from scratch.
            If Not strSearch = "" Then
                strSearch = Replace(strSearch, strCmdString, "", 1, 1)
                strSearch = strCmdString & strSearch
                My.Computer.Registry.SetValue(strKey, strValueName, strSearch)
            End If

        Catch ex As Exception
        End Try
    End Sub


End Class
