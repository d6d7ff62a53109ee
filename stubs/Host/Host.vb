Option Compare Text
Imports Microsoft.Win32
Imports Com.Interwoven.WorkSite.iManage
Imports Com.Interwoven.WorkSite.iManExt
' Stand-in for the WorkSite client and for Windows' installer tooling, neither of which can be had
' here. It does their part and no more:
'   Host.exe DMS.xml "Folder name"          the client: the selected folder's menu commands are created
'                                           by name from the registry lists, updated and shown; the
'                                           import command is run when active; then the DMS is saved
'                                           and the folder's tree printed.
'   Host.exe /install SolnoTra.dll KEY=value ...   the tooling: the assembly's RunInstaller classes are
'   Host.exe /uninstall SolnoTra.dll               installed and committed, or uninstalled.

Module Host
    ' The client's menu lists for folders, workspaces and tabs, in its two forms.
    Private ReadOnly strLists() As String = {
        "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Folder",
        "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Workspace",
        "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\FileSite\Commands\Tab",
        "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Folder",
        "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Workspace",
        "HKEY_LOCAL_MACHINE\Software\Interwoven\Worksite\8.0\DeskSite\Commands\Popup Menus\Tab"}
    ' What the client's own install puts in each list.
    Private Const strOwnCommands As String = "iManExt.NewFolderCmd,"

    <STAThread>
    Sub Main(ByVal args() As String)
        For Each strList As String In strLists
            If Registry.GetValue(strList, "Commands", Nothing) Is Nothing Then Registry.SetValue(strList, "Commands", strOwnCommands)
        Next
        If args(0) = "/install" Or args(0) = "/uninstall" Then
            RunInstallers(args(0) = "/install", args(1), args.Skip(2).ToArray())
        Else
            RunClient(args(0), args(1))
        End If
    End Sub

    Private Sub RunInstallers(ByVal bolInstall As Boolean, ByVal strAssembly As String, ByVal strParameters() As String)
        Dim state As New Hashtable
        For Each t As Type In Reflection.Assembly.LoadFrom(strAssembly).GetTypes()
            Dim attr As ComponentModel.RunInstallerAttribute = Attribute.GetCustomAttribute(t, GetType(ComponentModel.RunInstallerAttribute))
            If attr IsNot Nothing AndAlso attr.RunInstaller Then
                Dim inst As Configuration.Install.Installer = Activator.CreateInstance(t)
                inst.Context = New Configuration.Install.InstallContext(Nothing, strParameters)
                If bolInstall Then
                    inst.Install(state)
                    inst.Commit(state)
                Else
                    inst.Uninstall(state)
                End If
                Console.WriteLine(If(bolInstall, "Installed ", "Uninstalled ") & t.FullName)
            End If
        Next
    End Sub

    Private Sub RunClient(ByVal strDms As String, ByVal strFolder As String)
        Dim dms As IManDMS = IManDMS.Open(strDms)
        Dim iFolder As IManFolder = dms.GetFolder(strFolder)
        Dim iList As Integer
        Select Case iFolder.ObjectType.ObjectType
            Case imObjectType.imTypeWorkspace
                iList = 1
            Case imObjectType.imTypeTab
                iList = 2
        End Select
        For Each strProgID As String In CStr(Registry.GetValue(strLists(iList), "Commands", "")).Split(","c)
            If strProgID <> "" Then
                Try
                    ' As for a registered component, the assembly is the one the ProgID starts with.
                    Reflection.Assembly.Load(strProgID.Split("."c)(0))
                    Dim cmd As ICommand = CreateObject(strProgID)
                    Dim ctx As New ContextItems
                    ctx.Add("SelectedFolderObject", iFolder)
                    cmd.Initialize(ctx)
                    cmd.Update()
                    Console.WriteLine("Menu: " & Split(cmd.MenuText, vbTab)(0) & If(cmd.Status = CommandStatus.nrActiveCommand, " (active)", " (grayed)"))
                    If strProgID = "SolnoTra.ImportFolderCmd" And cmd.Status = CommandStatus.nrActiveCommand Then cmd.Execute()
                Catch ex As Exception
                    Console.WriteLine("Menu: " & strProgID & " is not available here: " & ex.Message)
                End Try
            End If
        Next
        dms.Save()
        If TypeOf iFolder Is IManFolderShortcut Then iFolder = CType(iFolder, IManFolderShortcut).Resolve()
        PrintFolder(iFolder, "")
    End Sub

    Private Sub PrintFolder(ByVal iFolder As IManFolder, ByVal strIndent As String)
        Console.WriteLine(strIndent & iFolder.Name & " (" & iFolder.ObjectType.ObjectType.ToString & ")")
        Dim params As IManProfileSearchParameters = iFolder.Database.Session.DMS.CreateProfileSearchParameters()
        params.Add(imProfileAttributeID.imProfileContainerID, iFolder.FolderID)
        For Each iDoc As IManDocument In iFolder.Database.SearchDocuments(params, False)
            Console.WriteLine(strIndent & "  Document " & iDoc.Number & ": " & iDoc.Description & If(iDoc.HasAttachments, " (has attachments)", ""))
            For Each id As imProfileAttributeID In [Enum].GetValues(GetType(imProfileAttributeID))
                If iDoc.GetAttributeValueByID(id) <> "" Then Console.WriteLine(strIndent & "    " & id.ToString & " = " & iDoc.GetAttributeValueByID(id))
            Next
            For Each acl As IManGroupACL In iDoc.Security.GroupACLs
                Console.WriteLine(strIndent & "    group " & acl.Group.Name & ": " & acl.Right)
            Next
            For Each acl As IManUserACL In iDoc.Security.UserACLs
                Console.WriteLine(strIndent & "    user " & acl.User.Name & ": " & acl.Right)
            Next
        Next
        For Each iSub As IManFolder In iFolder.SubFolders
            PrintFolder(iSub, strIndent & "  ")
        Next
    End Sub
End Module
