Imports Microsoft.Win32
Imports Com.Interwoven.WorkSite.iManage
Imports Com.Interwoven.WorkSite.iManExt

Public Class CommandTests
    Inherits TestBase

    ''' <summary>
    ''' Each of these registry values holds a comma-separated list of command names in which every
    ''' entry ends with a comma, so "A,B," has two entries and an empty list is the empty string.
    ''' </summary>
    Private Const FolderList As String = "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Folder"
    Private Const TabList As String = "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Tab"
    Private Const ClientTabList As String = "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\Client\DeskSite\Commands\Popup Menus\Tab"

    ''' <summary>
    ''' Passes the license key as a context parameter, as an installer command line would, and gives
    ''' Install and Uninstall each a new, empty state dictionary.
    ''' </summary>
    Private Shared Sub RunInstaller(ByVal bolInstall As Boolean)
        Dim inst As New Installer1
        inst.Context = New Configuration.Install.InstallContext(Nothing, {"LICENSEKEY=notthekey"})
        If bolInstall Then inst.Install(New Hashtable) Else inst.Uninstall(New Hashtable)
    End Sub

    <Fact>
    Public Sub InstallPutsTheCommandFirstInEachListAndUninstallTakesItOut()
        ' The command starts second in the folder list, so the test checks that install moves it
        ' to the front once rather than adding a second copy, giving
        ' "SolnoTra.ImportFolderCmd,A,B,".
        Registry.SetValue(FolderList, "Commands", "A,SolnoTra.ImportFolderCmd,B,")
        Registry.SetValue(TabList, "Commands", "")
        Registry.SetValue(ClientTabList, "Commands", "C,")
        ' The client tab list "C," gains the command, while the empty tab list is expected to stay
        ' empty, so install adds it only to lists that already have entries.
        RunInstaller(True)
        Assert.Equal("notthekey", Registry.GetValue(CmdSettings, "LicenseKey", Nothing))
        Assert.Equal("SolnoTra.ImportFolderCmd,A,B,", Registry.GetValue(FolderList, "Commands", Nothing))
        Assert.Equal("SolnoTra.ImportFolderCmd,C,", Registry.GetValue(ClientTabList, "Commands", Nothing))
        Assert.Equal("", Registry.GetValue(TabList, "Commands", Nothing))

        ' Uninstall takes the command out of both lists, leaving the other entries in order, and
        ' deletes the settings key that install wrote the license key under.
        RunInstaller(False)
        Assert.Equal("A,B,", Registry.GetValue(FolderList, "Commands", Nothing))
        Assert.Equal("C,", Registry.GetValue(ClientTabList, "Commands", Nothing))
        Assert.Null(Registry.LocalMachine.OpenSubKey("Software\IXRIRIX Logic\LandeRen"))
    End Sub

    ''' <summary>A command initialized as the client does, with the selected folder in its context when there is one.</summary>
    Private Shared Function CommandFor(ByVal selected As Object) As ImportFolderCmd
        Dim cmd As New ImportFolderCmd
        Dim ctx As New ContextItems
        ' With nothing selected, the context has no "SelectedFolderObject" entry at all, rather
        ' than an entry holding Nothing.
        If selected IsNot Nothing Then ctx.Add("SelectedFolderObject", selected)
        cmd.Initialize(ctx)
        Return cmd
    End Function

    Private Shared Function StatusFor(ByVal selected As Object) As CommandStatus
        Dim cmd As ImportFolderCmd = CommandFor(selected)
        ' Status is read only after Update, so it reflects the folder given to Initialize.
        cmd.Update()
        Return cmd.Status
    End Function

    <Fact>
    Public Sub UpdateIsActiveOnlyWhereSubFoldersMayBeAdded()
        ' Letters allows added folders, and the shortcut targets Letters, so both are active.
        ' Locked has addFolders='N', and a missing selection also greys the command.
        Assert.Equal(CommandStatus.nrActiveCommand, StatusFor(Dms.GetFolder("Letters")))
        Assert.Equal(CommandStatus.nrActiveCommand, StatusFor(Dms.GetFolder("Shortcut")))
        Assert.Equal(CommandStatus.nrGrayedCommand, StatusFor(Dms.GetFolder("Locked")))
        Assert.Equal(CommandStatus.nrGrayedCommand, StatusFor(Nothing))
    End Sub

    ''' <summary>Runs Execute on the selected folder; gives whether the import dialog showed its Amend and Advanced buttons, and its folder.</summary>
    Private Function Execute(ByVal selected As IManFolder) As Object()
        ' Stays Nothing if the import dialog never opens, because only the dialog callback fills
        ' it.
        Dim shown As Object() = Nothing
        ' Execute shows the import dialog modally, so the harness hands it to the callback, which
        ' reads three controls and closes the dialog so that Execute can return.
        UI.Run(Sub() CommandFor(selected).Execute(),
               Sub(dlg)
                   Dim frm As frmImport = dlg
                   shown = {frm.btnAmendAppMapping.Visible, frm.btnAdvanced.Visible, frm.lblFolderName.Text}
                   dlg.Close()
               End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub ExecuteRunsBehindTheTrialNoticeLogsAndShowsButtonsFromSettings()
        Registry.SetValue(CmdSettings, "LicenseKey", "notthekey")
        Registry.SetValue(CmdSettings, "Log", "Y")
        Registry.SetValue(CmdSettings, "ShowAmendButton", "N")
        ' Reloads the DMS with its unicode setting off, which the test expects to reach
        ' AllowUnicodeData as False.
        LoadDms(strUnicode:="N")
        Registry.SetValue(CmdSettings, "ShowAdvancedButton", "Y")
        ' The shortcut was selected, yet the dialog names its target folder's path. The Amend
        ' button is hidden and the Advanced button is shown, as the settings say.
        Assert.Equal(New Object() {False, True, "Matter\Documents\Letters"}, Execute(Dms.GetFolder("Shortcut")))
        ' The key "notthekey" runs the command in trial mode: the notice appears once and bolTrial
        ' is set.
        Assert.Equal({"<trial notice>"}, UI.Messages)
        Assert.True(bolTrial)
        Assert.False(AllowUnicodeData)
        ' The constructor points Appdata at Temp, so the log file is created under Temp.
        Dim strLog As String = IO.File.ReadAllText(IO.Path.Combine(Temp, "LandeRen", "SolnoTraLog.txt"))
        Assert.Contains("Running in Trial Mode", strLog)
        Assert.Contains("Processing Finished", strLog)
    End Sub

    <Fact>
    Public Sub ExecuteWithLogOffWritesNothing()
        Registry.SetValue(CmdSettings, "Log", "N")
        Execute(Dms.GetFolder("Letters"))
        Assert.Equal({"<trial notice>"}, UI.Messages)
        ' With logging off, the log file still exists but is empty.
        Assert.Equal("", IO.File.ReadAllText(IO.Path.Combine(Temp, "LandeRen", "SolnoTraLog.txt")))
    End Sub
End Class
