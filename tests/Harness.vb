Imports Microsoft.Win32
Imports Com.Interwoven.WorkSite.iManage

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's steps on a UI thread of its own with a time limit, and answers every modal dialog
''' they open: message boxes by the answer given (else OK or Yes), the trial notice by OK, and any
''' other dialog by the test's own action.
''' </summary>
Public Class UI
    ''' <summary>
    ''' Holds the text of each message box, and "&lt;trial notice&gt;" for each trial form, in the
    ''' order seen. Run clears it at the start, and tests read it after Run returns.
    ''' </summary>
    Public Shared Messages As New List(Of String)
    ''' <summary>
    ''' Dialogs already handled. A dialog still open on later ticks is acted on once, and closing it
    ''' removes it so the same instance can be handled again if it is shown again.
    ''' </summary>
    Private Shared ReadOnly mActed As New HashSet(Of Form)
    ''' <summary>
    ''' Set by the body or by a dialog callback on the UI thread, and read by the test thread after
    ''' Join. A later failure overwrites an earlier one.
    ''' </summary>
    Private Shared mError As Exception

    ''' <summary>
    ''' Runs the body on a new thread. A modal dialog runs its own message loop on that thread, so
    ''' the timer created there keeps ticking even while ShowDialog blocks the body.
    ''' </summary>
    Public Shared Sub Run(ByVal body As Action, Optional ByVal onDialog As Action(Of Form) = Nothing,
                          Optional ByVal answer As Func(Of String, String) = Nothing)
        mError = Nothing
        Messages.Clear()
        Dim t As New Threading.Thread(
            Sub()
                ' Polls every 50 ms for newly shown dialogs.
                Dim tm As New Timer With {.Interval = 50}
                AddHandler tm.Tick, Sub() Tick(onDialog, answer)
                tm.Start()
                Try
                    body()
                Catch ex As Exception
                    mError = ex
                End Try
                ' Disposed once the body ends, so no tick fires after Run returns.
                tm.Dispose()
            End Sub)
        ' A background thread does not keep the test process alive if the body hangs and the
        ' 30-second Join fails.
        t.IsBackground = True
        ' Windows Forms and COM objects need a single-threaded apartment.
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Assert.True(t.Join(30000), "The UI steps did not finish in time")
        ' Rethrows on the test thread with the failure's original stack trace kept.
        If mError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(mError).Throw()
    End Sub

    Private Shared Sub Tick(ByVal onDialog As Action(Of Form), ByVal answer As Func(Of String, String))
        ' Iterates over a copy, because callbacks can open and close forms while the loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible AndAlso mActed.Add(f) Then
                Dim dlg As Form = f
                AddHandler dlg.FormClosed, Sub() mActed.Remove(dlg)
                ' Any form whose type has a private instance field named msgbox_text is treated as
                ' a message box, and that field supplies the text.
                Dim field = dlg.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If field IsNot Nothing Then
                    Dim strText As String = field.GetValue(dlg)
                    Messages.Add(strText)
                    ' The answer function maps the message text to a button caption. With no
                    ' function, or no button with that caption, the first OK or Yes button is
                    ' used.
                    Dim strButton As String = If(answer Is Nothing, Nothing, answer(strText))
                    Dim buttons = dlg.Controls.OfType(Of Button)()
                    Dim btn = buttons.FirstOrDefault(Function(b) b.Text = strButton)
                    If btn Is Nothing Then btn = buttons.First(Function(b) b.Text = "OK" Or b.Text = "Yes")
                    ' Queues the click, so Tick returns first and the box closes from its own
                    ' message loop rather than inside the timer handler.
                    dlg.BeginInvoke(New Action(AddressOf btn.PerformClick))
                ElseIf TypeOf dlg Is frmTrial Then
                    Messages.Add("<trial notice>")
                    dlg.BeginInvoke(New Action(AddressOf CType(dlg, frmTrial).OKButton.PerformClick))
                ElseIf onDialog IsNot Nothing Then
                    dlg.BeginInvoke(New Action(Sub()
                                                   Try
                                                       onDialog(dlg)
                                                   Catch ex As Exception
                                                       mError = ex
                                                       ' Closing the dialog after a failed callback lets
                                                       ' the body carry on, so that Run can rethrow the
                                                       ' recorded error.
                                                       dlg.Close()
                                                   End Try
                                               End Sub))
                End If
            End If
        Next
    End Sub
End Class

''' <summary>
''' Each test starts and ends with no settings, a temporary folder, the globals cleared, and a DMS of
''' its own: workspace "Matter" > tab "Documents" > folders "Letters" (properties, group and user
''' rights) and "Locked" (takes nothing), and "Shortcut" to Letters.
''' </summary>
Public MustInherit Class TestBase
    Implements IDisposable
    ''' <summary>
    ''' A GUID in the name gives every test instance its own folder.
    ''' </summary>
    Protected ReadOnly Temp As String = IO.Path.Combine(IO.Path.GetTempPath(), "solnotra-" & Guid.NewGuid().ToString("N"))
    Protected Dms As IManDMS
    ''' <summary>
    ''' One relative key used under both hives, through SetMachine and SetUser.
    ''' </summary>
    Public Const Settings As String = "Software\TorneFen\LandeRen"
    Public Const CmdSettings As String = "HKEY_LOCAL_MACHINE\Software\IXRIRIX Logic\LandeRen"

    Protected Sub New()
        ' Clears first, so keys left by a test that failed before Dispose cannot leak in. The
        ' globals are reset because the code under test keeps state in them across tests, which
        ' run one at a time.
        ClearRegistry()
        IO.Directory.CreateDirectory(Temp)
        ' Redirects the application data folder, so log files land under Temp.
        Environment.SetEnvironmentVariable("Appdata", Temp)
        flog = Nothing
        bolLog = False
        bolTrial = False
        AllowUnicodeData = True
        LoadDms()
    End Sub

    ''' <summary>
    ''' The four values fill {0} to {3}: the database's public-folder flag, the current user's flag,
    ''' the inherited flag of the tab and Letters, and the unicode setting. iFolder is then set to
    ''' Letters, which Import works on.
    ''' </summary>
    Protected Sub LoadDms(Optional ByVal strDbPublic As String = "N", Optional ByVal strRolePublic As String = "Y",
                          Optional ByVal strInherited As String = "Y", Optional ByVal strUnicode As String = "Y")
        Dim strFile As String = IO.Path.Combine(Temp, "dms.xml")
        IO.File.WriteAllText(strFile, String.Format(
            "<DMS user='JSMITH'><Config name='ALLOW UNICODE DATA' value='{3}'/>" &
            "<Database name='TESTDB' createPublicFolder='{0}'>" &
            "<User name='JSMITH' createPublicFolder='{1}'/><User name='MJONES' createPublicFolder='N'/>" &
            "<Class name='DOC' subClassRequired='N'/><Class name='CORR' subClassRequired='Y'><SubClass name='LETTER'/></Class>" &
            "<Type name='WORD'/><Type name='ACROBAT'/><Type name='MIME'/>" &
            "<Workspace id='1' name='Matter' a25='CLIENT' a26='MATTER' addFolders='Y' addContents='N' inherited='N' visibility='Public'>" &
            "<Tab id='2' name='Documents' addFolders='Y' addContents='N' inherited='{2}' visibility='Public'>" &
            "<DocumentFolder id='3' name='Letters' addFolders='Y' addContents='Y' inherited='{2}' visibility='Private'>" &
            "<Property name='IMAN___26' value='MATTER'/><Property name='IMAN___25' value='CLIENT'/>" &
            "<GroupRight name='LEGAL' right='ReadWrite'/><UserRight name='MJONES' right='Read'/></DocumentFolder>" &
            "<DocumentFolder id='4' name='Locked' addFolders='N' addContents='N' inherited='N' visibility='Private'/>" &
            "<FolderShortcut id='5' name='Shortcut' target='3'/></Tab></Workspace></Database></DMS>",
            strDbPublic, strRolePublic, strInherited, strUnicode))
        Dms = IManDMS.Open(strFile)
        iFolder = Dms.GetFolder("Letters")
    End Sub

    Public Shared Sub ClearRegistry()
        For Each hive As RegistryKey In {Registry.CurrentUser, Registry.LocalMachine}
            ' Passing False makes a missing key no error.
            hive.DeleteSubKeyTree("Software\TorneFen", False)
            hive.DeleteSubKeyTree("Software\IXRIRIX Logic", False)
            hive.DeleteSubKeyTree("Software\Interwoven", False)
        Next
    End Sub

    Protected Shared Sub SetMachine(ByVal strName As String, ByVal strValue As String)
        Registry.SetValue("HKEY_LOCAL_MACHINE\" & Settings, strName, strValue)
    End Sub

    Protected Shared Sub SetUser(ByVal strName As String, ByVal strValue As String)
        Registry.SetValue("HKEY_CURRENT_USER\" & Settings, strName, strValue)
    End Sub

    ''' <summary>Writes files (relative path, content) under the temporary folder.</summary>
    Protected Function MakeFiles(ParamArray strFiles() As String) As String
        ' Arguments come in pairs of path and content, so MakeFiles("A/f1.txt", "x", "B/f1.txt",
        ' "x") creates folders A and B and writes one file in each.
        For i As Integer = 0 To UBound(strFiles) Step 2
            Dim strPath As String = IO.Path.Combine(Temp, strFiles(i))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strPath))
            IO.File.WriteAllText(strPath, strFiles(i + 1))
        Next
        Return Temp
    End Function

    ''' <summary>Opens the import dialog on iFolder, lets the test fill it, and clicks OK.</summary>
    Protected Function Import(ByVal strDir As String, Optional ByVal setup As Action(Of frmImport) = Nothing,
                              Optional ByVal onDialog As Action(Of Form) = Nothing,
                              Optional ByVal answer As Func(Of String, String) = Nothing) As frmImport
        ' Captured so the caller can look at the dialog after Run returns.
        Dim frm As frmImport = Nothing
        UI.Run(Sub()
                   frm = New frmImport
                   frm.Show()
                   frm.txtImportDir.Text = strDir
                   If setup IsNot Nothing Then setup(frm)
                   frm.btnOK.PerformClick()
                   ' Clicking OK may already have closed and disposed the dialog.
                   If Not frm.IsDisposed Then frm.Close()
               End Sub, onDialog, answer)
        Return frm
    End Function

    ''' <summary>Picks names in the advanced viewer: the folder at the path, then those items.</summary>
    Protected Function Pick(ByVal strPath As String, ParamArray strNames() As String) As Action(Of Form)
        Return Sub(dlg)
                   Dim viewer As ExplorerStyleViewer = dlg
                   ' Walks from the "/" root, expanding each node before searching it, so "a/b"
                   ' expands the root, finds a, expands a, then finds b.
                   Dim node As TreeNode = viewer.tvFolders.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "/")
                   For Each strName As String In strPath.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                       node.Expand()
                       node = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = strName)
                   Next
                   viewer.tvFolders.SelectedNode = node
                   For Each lItem As ListViewItem In viewer.lstFiles.Items
                       ' Items not named are deselected, so only the named ones stay selected.
                       lItem.Selected = strNames.Contains(lItem.Text)
                   Next
                   viewer.btnOK.PerformClick()
               End Sub
    End Function

    ''' <summary>The folder at a path of names below Letters.</summary>
    Protected Function Folder(ParamArray strNames() As String) As IManFolder
        ' The function's own name is the result. With no names it returns Letters, and each name
        ' goes one level down.
        Folder = Dms.GetFolder("Letters")
        For Each strName As String In strNames
            Folder = Folder.SubFolders.ItemByName(strName)
        Next
    End Function

    ''' <summary>The documents filed in a folder, by description.</summary>
    Protected Function Docs(ByVal iFol As IManFolder) As Dictionary(Of String, IManDocument)
        Dim params As IManProfileSearchParameters = Dms.CreateProfileSearchParameters()
        params.Add(imProfileAttributeID.imProfileContainerID, iFol.FolderID)
        ' Keyed by description, so two documents with the same description in one folder make
        ' ToDictionary throw.
        Return iFol.Database.SearchDocuments(params, False).ToDictionary(Function(d) d.Description)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ClearRegistry()
        ' The log file is closed before Temp is deleted, because an open file inside it would stop
        ' the deletion on Windows.
        If flog IsNot Nothing Then flog.Close()
        flog = Nothing
        IO.Directory.Delete(Temp, True)
    End Sub
End Class
