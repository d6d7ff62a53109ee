' Imports files from disk into the document-management folder held in the shared iFolder. The user
' picks a source and a profile: the source is a typed or browsed directory, or a set of files or
' directories chosen in ExplorerStyleViewer, and the profile is an author, a class and an optional
' sub class. btnOK_Click checks these against the database, counts the files, applies the registry
' limits and then walks the source. ImportDocsAndFolders recurses into directories and filters
' files; ProcessDoc maps each extension to a type and class; LocateFolder and FindDocFolder mirror
' the directory path as document folders; and ImportDoc2 creates the profile and checks the file
' in. All of these steps share bolProcessing and poll it between files, so the OK button, which
' doubles as Stop, can end a run; Option Compare Text makes the = and <> string tests ignore case.
Option Compare Text
Imports Com.Interwoven.WorkSite.iManage
Imports Com.Interwoven.Worksite.iManExt

Public Class frmImport
    ''' <summary>
    ''' Pipe-separated extension map read from the registry, each entry
    ''' "ext,type[,class[:subclass]]" as ProcessDoc splits it; for example "txt,TEXT,MEMO:NOTE"
    ''' gives type TEXT, class MEMO, sub class NOTE.
    ''' </summary>
    Dim strExts As String
    ''' <summary>
    ''' Kept between clicks so reopening the advanced viewer shows the previous selection; it is set
    ''' to Nothing on Cancel and at the end of a run, so the next Advanced click builds a fresh
    ''' viewer.
    ''' </summary>
    Dim AdvancedForm As ExplorerStyleViewer
    ''' <summary>
    ''' True while an import runs. The directory, file and folder-walk loops test it after
    ''' Application.DoEvents, so a Stop click, Cancel, or declining a private folder sets it False
    ''' and the run unwinds at the next check.
    ''' </summary>
    Dim bolProcessing As Boolean
    ''' <summary>
    ''' Records that the user agreed to private folders during this run, so FindDocFolder asks at
    ''' most once; btnOK_Click resets it at the start of every run.
    ''' </summary>
    Dim bolCreatePrivateFolders As Boolean
    ''' <summary>
    ''' When True, a source file is deleted after its check-in succeeds, which turns the copy into a
    ''' move.
    ''' </summary>
    Dim bolMoveDoc As Boolean
    ''' <summary>
    ''' Raw registry values read in frmImport_Load; they only decide the initial state of the option
    ''' controls.
    ''' </summary>
    Dim DeleteOriginalDocOnImport As String
    Dim ExtractEmailMetadata As String
    Dim ConvertToMSG As String
    ''' <summary>
    ''' Result of the advanced viewer: the marker text, the base directory and the list view whose
    ''' selected item texts are names directly under strPath.
    ''' </summary>
    Dim strMessage As String
    Dim strPath As String
    Dim lvFiles As ListView

    ''' <summary>
    ''' Clearing bolProcessing lets a running import stop at its next poll. The form is only hidden
    ''' here, whereas a finished run closes it.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        bolProcessing = False
        Me.Hide()
        AdvancedForm = Nothing
    End Sub

    ''' <summary>
    ''' The viewer is created once and shown modally, then its result is copied. Only the two marker
    ''' texts keep the path and the list; any other result clears them, although txtImportDir still
    ''' shows whatever message came back.
    ''' </summary>
    Private Sub btnAdvanced_Click(sender As Object, e As EventArgs) Handles btnAdvanced.Click
        If AdvancedForm Is Nothing Then
            AdvancedForm = New ExplorerStyleViewer
            AdvancedForm.SetControls()
        End If
        AdvancedForm.ShowDialog()
        strMessage = AdvancedForm.strMessage
        txtImportDir.Text = strMessage
        ' btnOK_Click later compares txtImportDir.Text with these exact texts to choose files
        ' mode, directories mode or standard mode.
        If AdvancedForm.strMessage = "<Advanced Selection - Files>" Or AdvancedForm.strMessage = "<Advanced Selection - Directories>" Then
            strPath = AdvancedForm.strPath
            lvFiles = AdvancedForm.lstFiles
        Else
            strMessage = ""
            strPath = ""
            lvFiles = Nothing
        End If
    End Sub

    Private Sub btnAmendAppMapping_Click(sender As Object, e As EventArgs) Handles btnAmendAppMapping.Click
        ' The amend dialog gets a reference back to this form through dlgImport.
        Dim dlg As New frmAmend
        dlg.dlgImport = Me
        dlg.ShowDialog()
    End Sub

    Private Sub btnDir_Click(sender As Object, e As EventArgs) Handles btnDir.Click
        ' A cancelled browse leaves the current directory text unchanged.
        If FolderBrowserDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        txtImportDir.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' Runs the class picker against the folder's database. After Execute, the context item
    ''' "IManExt.Refresh" is True only when the user made a choice, and "IManExt.SelectedString"
    ''' then holds it. Errors are logged and the text box keeps its value.
    ''' </summary>
    Private Sub btnLookupClass_Click(sender As Object, e As EventArgs) Handles btnLookupClass.Click
        Dim class_lookup As ClassLookupCmd
        Dim ctx As ContextItems
        Try
            class_lookup = New ClassLookupCmd
            ctx = New ContextItems
            ctx.Add("IManExt.SelectionDlg.Object", iFolder.Database)
            class_lookup.Initialize(ctx)
            class_lookup.Execute()
            If (ctx.Item("IManExt.Refresh") = True) Then
                txtClass.Text = CStr(ctx.Item("IManExt.SelectedString"))
            End If
        Catch ex As Exception
            WriteLog(flog, bolLog, ex.Message)
        End Try

        ctx = Nothing
    End Sub

    Private Sub btnLookupSubClass_Click(sender As Object, e As EventArgs) Handles btnLookupSubClass.Click
        ' The sub class lookup is scoped by its parent class, so it cannot run without one.
        If txtClass.Text = "" Then
            MsgBox("Please select a Document Class before selecting a Sub Class")
            Exit Sub
        End If
        txtSubClass.Text = LookupSubClass(txtClass.Text)
    End Sub

    ''' <summary>
    ''' Returns "" when the picker is cancelled or throws. The caller assigns the result without a
    ''' check, so either case clears txtSubClass.
    ''' </summary>
    Private Function LookupSubClass(strParentClass As String) As String
        Dim subclass_lookup As SubClassLookupCmd
        Dim ctx As ContextItems
        LookupSubClass = ""
        Try
            subclass_lookup = New SubClassLookupCmd
            ctx = New ContextItems
            ctx.Add("IManExt.SelectionDlg.Object", iFolder.Database)
            ' ParentAlias limits the picker to the sub classes of the given class.
            ctx.Add("IManExt.SelectionDlg.ParentAlias", strParentClass)
            subclass_lookup.Initialize(ctx)
            subclass_lookup.Execute()
            If (ctx.Item("IManExt.Refresh") = True) Then
                LookupSubClass = CStr(ctx.Item("IManExt.SelectedString"))
            End If
        Catch ex As Exception
            WriteLog(flog, bolLog, ex.Message)
        End Try
        ctx = Nothing
    End Function

    ''' <summary>
    ''' Same picker pattern as the class lookup, filling the author box only when a choice was made.
    ''' </summary>
    Private Sub btnLookupAuthor_Click(sender As Object, e As EventArgs) Handles btnLookupAuthor.Click
        Dim author_lookup As AuthorLookupCmd
        Dim ctx As ContextItems
        Try
            author_lookup = New AuthorLookupCmd
            ctx = New ContextItems
            ctx.Add("IManExt.SelectionDlg.Object", iFolder.Database)
            author_lookup.Initialize(ctx)
            author_lookup.Execute()
            If (ctx.Item("IManExt.Refresh") = True) Then
                txtAuthor.Text = CStr(ctx.Item("IManExt.SelectedString"))
            End If
        Catch ex As Exception
            WriteLog(flog, bolLog, ex.Message)
        End Try
        ctx = Nothing
    End Sub
    ''' <summary>
    ''' The same button starts and stops a run. Before importing, the method checks in this order:
    ''' the source, that author and class are entered, the class and sub class, the author, the
    ''' extension map, the target folder in files mode, and the file count against the trial and
    ''' registry limits. Every rejection resets bolProcessing and the button text, so the next click
    ''' starts cleanly. The method ends by logging the run totals and closing the form.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim i As Integer
        Dim strUL As String
        Dim strSTO As String
        Dim strWSPath As String
        Dim iFol As IManFolder
        Dim lv As ListViewItem

        ' While a run is active the button reads Stop. Clicking it only clears the flag; the
        ' running loops, which keep pumping messages with Application.DoEvents, see the flag and
        ' return.
        If btnOK.Text = "OK" Then
            bolProcessing = True
            btnOK.Text = "Stop"
            lngTotalFileCount = 0
            lngTotalFailedFileCount = 0
        Else
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        End If
        ' Reset so that the private-folder question in FindDocFolder can be asked again in this
        ' run.
        bolCreatePrivateFolders = False

        ' Settings are stored before any validation, so a class or option is remembered even when
        ' the run is rejected below.
        SaveUserSettings()

        If txtImportDir.Text = "" Then
            MsgBox("Please select a folder to import")
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        End If

        ' 19 is the length of "<Advanced Selection". A shorter text cannot be a marker, so it must
        ' be an existing directory. A longer text that is not a marker must be one too.
        If txtImportDir.Text.Length < 19 Then
            If Dir(txtImportDir.Text, FileAttribute.Directory) = "" Then
                MsgBox("Directory " & txtImportDir.Text & " does not exist")
                txtImportDir.Focus()
                bolProcessing = False
                btnOK.Text = "OK"
                Exit Sub
            End If
        Else
            ' Marker texts skip the existence test, because their base path strPath comes from the
            ' viewer.
            If txtImportDir.Text.Substring(0, 19) <> "<Advanced Selection" Then
                If IO.Directory.Exists(txtImportDir.Text) = False Then
                    MsgBox("Directory " & txtImportDir.Text & " does not exist")
                    bolProcessing = False
                    btnOK.Text = "OK"
                    Exit Sub
                End If
            End If
        End If

        If txtAuthor.Text = "" Then
            MsgBox("You must select an author")
            txtAuthor.Focus()
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        End If

        If txtClass.Text = "" Then
            MsgBox("You must select a document class")
            txtClass.Focus()
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        End If

        Dim bolSubClass As Boolean
        ' The class must exist by exact name in the folder's database. An invalid class or sub
        ' class is cleared so that the user has to pick again; the sub class is checked only when
        ' one was entered.
        If CheckClass(txtClass.Text, iFolder.Database, bolSubClass) = False Then
            MsgBox("Document Class: " & txtClass.Text & " is invalid in database: " & iFolder.Database.Name)
            txtClass.Text = ""
            txtClass.Focus()
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        Else
            If txtSubClass.Text <> "" Then
                If CheckSubClass(txtClass.Text, txtSubClass.Text, iFolder.Database) = False Then
                    MsgBox("Document Sub Class: " & txtSubClass.Text & " is invalid in database: " & iFolder.Database.Name)
                    txtSubClass.Text = ""
                    txtSubClass.Focus()
                    bolProcessing = False
                    btnOK.Text = "OK"
                    Exit Sub
                End If
            End If
        End If
        ' The author must be an existing user, found by exact match.
        If CheckAuthor(txtAuthor.Text, iFolder.Database) = False Then
            MsgBox("Author: " & txtAuthor.Text & " is invalid in database: " & iFolder.Database.Name)
            txtAuthor.Text = ""
            txtAuthor.Focus()
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        End If

        ' The user key wins, and the machine key is read only when the user value is empty or
        ' missing. This overrides the machine-only value that SaveUserSettings just loaded into
        ' strExts.
        strExts = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "Extensions", ""))
        If strExts = "" Then strExts = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\", "Extensions", ""))

        ' AppCodesValid receives the database and the extension map; when it returns False the run
        ' ends here without a message from this method.
        If AppCodesValid(iFolder.Database, strExts) = False Then
            bolProcessing = False
            btnOK.Text = "OK"
            Exit Sub
        End If

        ' Refresh repaints the label at once, because the counting below runs on the UI thread
        ' before any messages are pumped.
        lblProgress.Text = "Please wait.. checking files..."
        lblProgress.Refresh()

        ' Read from the option now rather than trusting the value set in Load, since the user may
        ' have changed it.
        bolMoveDoc = optMove.Checked

        Dim lngFiles As Long
        If txtImportDir.Text = "<Advanced Selection - Files>" Then
            ' Files mode checks files straight into iFolder, so that folder must accept added
            ' contents. The other modes create and fill subfolders instead.
            If iFolder.Contents.IsOperationAllowed(imContentsOp.imAddContentsOp) = False Then
                WriteLog(flog, bolLog, "WARNING: Advanced mode, Cannot import files to folder " & iFolder.Name)
                MsgBox("You cannot import files to the folder " & iFolder.Name & vbCrLf & vbCrLf &
                        "The folder needs to be a document folder")
                bolProcessing = False
                btnOK.Text = "OK"
                Exit Sub
            End If
            lngFiles = GetAdvancedNumFiles(lvFiles)
            WriteLog(flog, bolLog, "Advanced mode, number of files: " & lngFiles)
        ElseIf txtImportDir.Text = "<Advanced Selection - Directories>" Then
            ' Directories mode passes each selected directory under strPath to GetDirectorySize
            ' through one shared counter.
            lngFiles = GetAdvancedNumFilesDirs(strPath, lvFiles)
        Else
            GetDirectorySize(txtImportDir.Text, lngFiles, True)
            WriteLog(flog, bolLog, "Standard mode, number of files: " & lngFiles)
        End If

        ' UpperLimit defaults to 1000 when missing, and an empty or non-numeric value also falls
        ' back to "1000".
        strUL = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\", "UpperLimit", 1000))
        If strUL = "" Or IsNumeric(strUL) = False Then strUL = "1000"

        ' StopImportOnUpperLimit defaults to "Y". Only "N", compared through UCase, allows a
        ' confirmation; any other value blocks a run at the limit.
        strSTO = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\", "StopImportOnUpperLimit", "Y"))
        WriteLog(flog, bolLog, "Upper limit: " & strUL)
        WriteLog(flog, bolLog, "Stop on upper limit: " & strSTO)
        WriteLog(flog, bolLog, "Extensions: " & strExts)

        ' Builds the target path for the log by prepending each parent's name. For folder B under
        ' A under root R: "B", then "A\B", then "R\A\B", and the loop stops at R.
        strWSPath = iFolder.Name
        iFol = iFolder
        Do While iFol.IsRootLevelFolder = False
            iFol = iFol.Parent
            strWSPath = iFol.Name & "\" & strWSPath
        Loop
        WriteLog(flog, bolLog, "Worksite Folder: " & strWSPath)

        lblProgress.Text = ""
        lblProgress.Refresh()

        ' In trial mode a run of more than 50 files ends after frmTrial is shown; exactly 50 files
        ' are still allowed.
        If bolTrial = True And lngFiles > 50 Then
            Dim vfrmTrial As New frmTrial
            vfrmTrial.ShowDialog()
            bolProcessing = False
            btnOK.Text = "OK"
            MsgBox("Attempting to import " & lngFiles & " files")
            Exit Sub
        End If

        ' The test is greater-or-equal, so with the default limit a run of exactly 1000 files
        ' already reaches this branch.
        If lngFiles >= Val(strUL) Then
            If UCase(strSTO) = "N" Then
                ' Str puts a leading space before a positive number, which supplies the space
                ' after "import": Str(1200) gives " 1200".
                i = MsgBox("This will import" & Str(lngFiles) & " files. Do you want to proceed ?", MsgBoxStyle.YesNo, "Large number of files to be imported")
                If i = MsgBoxResult.No Then
                    bolProcessing = False
                    btnOK.Text = "OK"
                    Exit Sub
                End If
            Else
                MsgBox("Attempting to import " & Str(lngFiles) & " files. Contact IT helpdesk to perform this operation", vbOKOnly, "Large number of files to be imported")
                bolProcessing = False
                btnOK.Text = "OK"
                Exit Sub
            End If
        End If

        bolProcessing = True
        ' Each selected directory becomes its own root, so its name becomes the top folder under
        ' iFolder, or matches iFolder itself when the names are equal.
        If txtImportDir.Text = "<Advanced Selection - Directories>" Then
            For Each lv In lvFiles.Items
                If lv.Selected = True Then
                    ' The separator test avoids a doubled separator when strPath already ends with
                    ' one, as a drive root such as "C:\" does.
                    If strPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
                        ImportDocsAndFolders(strPath & lv.Text, strPath & lv.Text, False, False)
                    Else
                        ImportDocsAndFolders(strPath & IO.Path.DirectorySeparatorChar & lv.Text, strPath & IO.Path.DirectorySeparatorChar & lv.Text, False, False)
                    End If
                End If
            Next
        ElseIf txtImportDir.Text = "<Advanced Selection - Files>" Then
            ' bolJustFiles = True makes ProcessDoc use iFolder directly, without subfolders. The
            ' literal zeros are passed ByRef as temporaries, so only the global totals record this
            ' mode.
            For Each lv In lvFiles.Items
                If lv.Selected = True Then
                    If strPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
                        ProcessDoc(strPath & lv.Text, lv.Text, strPath, True, False, 0, 0)
                    Else
                        ProcessDoc(strPath & IO.Path.DirectorySeparatorChar & lv.Text, lv.Text, strPath, True, False, 0, 0)
                    End If
                End If
            Next
        Else
            ' Standard mode: the chosen directory is the root, so its name is the first folder
            ' segment that LocateFolder maps.
            If IO.Directory.Exists(txtImportDir.Text) = True Then
                ImportDocsAndFolders(txtImportDir.Text, txtImportDir.Text, False, False)
            End If
        End If
        rootfolder = Nothing
        iFol = Nothing

        bolProcessing = False
        btnOK.Text = "OK"
        WriteLog(flog, bolLog, "*****************************************************************")
        WriteLog(flog, bolLog, "Total files imported :" & lngTotalFileCount)
        WriteLog(flog, bolLog, "Total files skipped :" & lngTotalFailedFileCount)
        WriteLog(flog, bolLog, "*****************************************************************")

        ' A finished run closes the form, whereas Cancel only hides it.
        MsgBox("Finished")
        AdvancedForm = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stores the class and the three options as "Y" or "N" strings under the current-user key,
    ''' where frmImport_Load reads them back. strExts is reloaded here from the machine key only.
    ''' </summary>
    Private Sub SaveUserSettings()
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "DefaultDocClass", txtClass.Text, Microsoft.Win32.RegistryValueKind.String)
        strExts = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\", "Extensions", ""))

        If optMove.Checked = True Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "DeleteOriginalDocOnImport",
                                          "Y", Microsoft.Win32.RegistryValueKind.String)
        Else
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "DeleteOriginalDocOnImport",
                                          "N", Microsoft.Win32.RegistryValueKind.String)
        End If

        If chkEmailMetadata.Checked = True Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "ExtractEmailMetadata",
                                          "Y", Microsoft.Win32.RegistryValueKind.String)
        Else
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "ExtractEmailMetadata",
                                          "N", Microsoft.Win32.RegistryValueKind.String)
        End If

        If chkConvertEML.Checked = True Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "ConvertToMSG",
                                          "Y", Microsoft.Win32.RegistryValueKind.String)
        Else
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "ConvertToMSG",
                                          "N", Microsoft.Win32.RegistryValueKind.String)
        End If

    End Sub
    ''' <summary>
    ''' Adds the files of every selected directory under path by passing one lngFiles variable to
    ''' GetDirectorySize for each of them, then returns it.
    ''' </summary>
    Private Function GetAdvancedNumFilesDirs(ByVal path As String, ByVal lv As ListView) As Long
        Dim lvItm As ListViewItem
        Dim lngFiles As Long = 0

        For Each lvItm In lv.Items
            If lvItm.Selected = True Then
                GetDirectorySize(path & IO.Path.DirectorySeparatorChar & lvItm.Text, lngFiles, True)
            End If
        Next
        Return lngFiles
    End Function

    ''' <summary>
    ''' Counts the selected items; for example, 3 selected out of 10 listed gives 3.
    ''' </summary>
    Private Function GetAdvancedNumFiles(ByVal lv As ListView) As Long
        Dim lvItm As ListViewItem
        Dim lngFiles As Long = 0
        For Each lvItm In lv.Items
            If lvItm.Selected = True Then
                lngFiles += 1
            End If
        Next
        Return lngFiles
    End Function

    ''' <summary>
    ''' Walks depth first: every subdirectory of fld is imported before fld's own files. strRootDir
    ''' stays the same through the whole recursion, so that LocateFolder can map each file's path
    ''' relative to the root. The file filter, the per-directory logging and the empty-folder step
    ''' all happen at this level.
    ''' </summary>
    Private Sub ImportDocsAndFolders(ByVal strRootDir As String, ByVal fld As String, ByVal bolJustFiles As Boolean,
                                     ByVal bolJustFolders As Boolean)

        Dim bolCreateFolder As Boolean
        Dim strFolder As String
        Dim strSkip As String
        Dim lngFilesImported As Long
        Dim lngFilesNotImported As Long
        Dim FI As IO.FileInfo
        Dim FA As IO.FileAttributes
        Dim DI As IO.DirectoryInfo = New IO.DirectoryInfo(fld)

        strSkip = ""

        ' Each subtree is finished before its siblings. DoEvents lets Stop and Cancel clicks run,
        ' and the flag is checked after each subtree.
        For Each strFolder In IO.Directory.GetDirectories(fld)
            ImportDocsAndFolders(strRootDir, strFolder, bolJustFiles, bolJustFolders)
            Application.DoEvents()
            If bolProcessing = False Then Exit Sub
        Next

        ' With bolJustFolders, no files are read. LocateFolder gets a placeholder file name under
        ' the root, so the folder chain ending at the root's name is found or created.
        If bolJustFolders = True Then
            LocateFolder(strRootDir, strRootDir & IO.Path.DirectorySeparatorChar & "dummy.doc", iFolder)
            Exit Sub
        End If
        lngFilesImported = 0
        lngFilesNotImported = 0
        For Each FI In DI.GetFiles
            ' Despite its name, bolCreateFolder means "import this file". Each filter that matches
            ' overwrites the reason, so the last one wins: a hidden, empty "~x.doc" passes the
            ' temporary and zero-byte tests and is logged as "(hidden file)".
            bolCreateFolder = True 'create a folder for this object  
            strSkip = ""
            Try
                Application.DoEvents()
                ' Leaving here inside the loop also skips the per-directory log lines and the
                ' empty-folder step below.
                If bolProcessing = False Then Exit Sub

                If FI.Name.StartsWith("~") Then 'File starts with ~ which means temporary files
                    strSkip = "(temporary file)"
                    bolCreateFolder = False
                End If

                If FI.Length = 0 Then
                    strSkip = "(zero byte file)"
                    bolCreateFolder = False
                End If

                FA = FI.Attributes

                If (FA And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
                    strSkip = "(hidden file)"
                    bolCreateFolder = False
                End If

                If (FA And IO.FileAttributes.System) = IO.FileAttributes.System Then
                    strSkip = "(system file)"
                    bolCreateFolder = False
                End If

                If bolCreateFolder = True Then
                    ' The per-directory counters are passed ByRef, so ProcessDoc increments them
                    ' in place alongside the run totals.
                    ProcessDoc(FI.FullName, FI.Name, strRootDir, bolJustFiles, bolJustFolders, lngFilesImported, lngFilesNotImported)
                Else
                    WriteLog(flog, bolLog, "Skipping file " & strSkip & " : " & FI.FullName)
                    lngFilesNotImported += 1
                    lngTotalFailedFileCount += 1
                End If
                ' The labels show the totals for the whole run, not just for this directory.
                lblTotalFileCount.Text = "Imported:" & lngTotalFileCount
                lblTotalFailedFileCount.Text = "Skipped:" & lngTotalFailedFileCount

                Application.DoEvents()

            Catch ex As Exception
                ' A file that throws here is logged but is added to neither counter.
                WriteLog(flog, bolLog, "Error in ImportDocsAndFolders : " & FI.FullName & " : " & ex.Message)
            End Try
        Next
        WriteLog(flog, bolLog, "ImportDocsAndFolders - Files imported for " & fld & " :" & lngFilesImported)
        WriteLog(flog, bolLog, "ImportDocsAndFolders - Files skipped or " & fld & " :" & lngFilesNotImported)

        ' bolCreateFolder keeps the value from the last file looked at, and it is False when the
        ' directory has no files. In that case, with chkEmptyFolders ticked, the matching folder
        ' is still created through the placeholder path; LocateFolder never uses the file name
        ' segment.
        If bolCreateFolder = False And chkEmptyFolders.Checked = True Then
            LocateFolder(strRootDir, fld & IO.Path.DirectorySeparatorChar & "dummy.doc", iFolder)
        End If
    End Sub

    ''' <summary>
    ''' Decides whether one file is imported, and with what type and class, then hands it to
    ''' ImportDoc2 and does the move-mode delete. The first entry of strExts whose extension
    ''' matches, ignoring case, supplies the type; its optional third field supplies the class and
    ''' the sub class after a colon. An entry with only two fields falls back to the form's class
    ''' and sub class. All outcomes update both the per-directory and the run counters.
    ''' </summary>
    Private Sub ProcessDoc(ByVal strFullPath As String, ByVal filename As String, ByVal strRootDir As String,
                           ByVal bolJustFiles As Boolean, bolJustFolders As Boolean, ByRef filecount As Long,
                           ByRef failedfilecount As Long)
        Dim iFldr As IManDocumentFolder
        Dim strDocType As String = ""
        Dim strExt As String
        Dim strAppCodes() As String
        Dim i As Integer
        Dim bolImportDoc As Boolean
        Dim AppData() As String
        Dim strClass As String = ""
        Dim strSubClass As String = ""
        Dim strExPath As String = ""
        Dim myRDOMail As Redemption.RDOMail = Nothing
        Dim strMsg As String
        Try
            WriteLog(flog, bolLog, "Importing: " & strFullPath)

            bolImportDoc = False
            If InStr(1, filename, ".") > 0 Then
                ' The extension is the text after the last dot: "a.b.txt" gives "txt".
                strExt = Mid(filename, InStrRev(filename, ".") + 1)
                strAppCodes = strExts.Split("|"c)
                For i = 0 To UBound(strAppCodes)
                    AppData = Split(strAppCodes(i), ",")
                    ' An entry with a single field makes AppData(1) throw; the Catch below then
                    ' counts the file as skipped.
                    If UCase(strExt) = UCase(AppData(0)) Then
                        strDocType = ""
                        'Need to work out doc type
                        If strDocType = "" Then
                            strDocType = AppData(1)
                            WriteLog(flog, bolLog, "Doc type " & strDocType & " discovered from app settings : " & filename)
                        End If
                        ' A class field without a colon leaves strSubClass as "", so the form's
                        ' sub class is not applied to such files.
                        If UBound(AppData) > 1 Then
                            If InStr(1, AppData(2), ":") > 0 Then
                                Dim strSplit() As String = Split(AppData(2), ":")
                                strClass = strSplit(0)
                                strSubClass = strSplit(1)
                            Else
                                strClass = AppData(2)
                            End If
                        Else
                            strClass = txtClass.Text
                            strSubClass = txtSubClass.Text
                        End If
                        bolImportDoc = True
                        Exit For
                    End If
                Next
            Else
                ' A file with no dot is imported only when ImportFilesWithNoExtensions is "Y", the
                ' default. Its type stays "", which ImportDoc2 turns into "WORD".
                If CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\",
                                                       "ImportFilesWithNoExtensions", "Y")) = "Y" Then
                    bolImportDoc = True
                    strClass = txtClass.Text
                    strSubClass = txtSubClass.Text
                End If
            End If
            ReDim strAppCodes(0)
            ReDim AppData(0)
            If bolImportDoc = True Then
                lblProgress.Text = strFullPath
                Application.DoEvents()
                ' Files mode targets iFolder; the other modes mirror the file's directory path
                ' below the root through LocateFolder.
                If bolJustFiles = True Then
                    iFldr = iFolder
                Else
                    iFldr = DirectCast(LocateFolder(strRootDir, strFullPath, iFolder), IManDocumentFolder)
                End If

                ' LocateFolder clears bolProcessing when the user declines a private folder, so
                ' the import stops before this file is checked in.
                If bolProcessing = False Then Exit Sub

                If bolJustFolders = False Then
                    If ImportDoc2(iFldr, strFullPath, strDocType, txtAuthor.Text, strClass, strSubClass, strExPath, myRDOMail) = True Then
                        filecount += 1
                        lngTotalFileCount += 1
                        If strExPath <> "" Then strFullPath = strExPath
                        If bolMoveDoc = True Then
                            Try
                                'delete the source file
                                If IO.File.Exists(strFullPath) Then Kill(strFullPath)
                            Catch ex As Exception
                                WriteLog(flog, bolLog, "Error in ProcessDoc (Deleting imported file) : " & ex.Message & strFullPath)
                            End Try
                        End If
                    Else
                        WriteLog(flog, bolLog, "Skipping file (failed to import using ImportDoc2 method) : " & strFullPath)
                        failedfilecount += 1
                        lngTotalFailedFileCount += 1
                    End If
                End If
            Else
                ' Reached when no map entry matched the extension, or when files without an
                ' extension are turned off.
                failedfilecount += 1
                lngTotalFailedFileCount += 1
                strMsg = "Skipping file (extension excluded) : " & strFullPath
                WriteLog(flog, bolLog, strMsg)
            End If
            iFldr = Nothing
        Catch ex As Exception
            strMsg = "Skipping file (error in ProcessDoc) : " & strFullPath & " : " & ex.Message
            WriteLog(flog, bolLog, strMsg)
            iFldr = Nothing
            failedfilecount += 1
            lngTotalFailedFileCount += 1
        End Try
    End Sub

    ''' <summary>
    ''' Creates a profile in iFldr's database, copies the folder's metadata and security onto it,
    ''' and checks the file in as a new document into iFldr. It returns True only when the check-in
    ''' succeeded. FilePath is ByRef, so an EML conversion hands the .msg path back to ProcessDoc,
    ''' and strEMLFilePath carries the original path. Errors are logged and give False.
    ''' </summary>
    Private Function ImportDoc2(ByVal iFldr As IManDocumentFolder, ByRef FilePath As String, ByVal strAppCode As String,
                                ByVal strAuthor As String, ByVal strClass As String, ByVal strSubClass As String,
                                ByRef strEMLFilePath As String, ByRef myRDOMail As Redemption.RDOMail) As Boolean

        Dim myDoc As IManDocument
        Dim myDoc3 As IManDocument3
        Dim strDesc As String
        Dim bolClassCheck As Boolean
        Dim iResult As IManCheckinResult
        Dim bDuplicated As Boolean = False

        ImportDoc2 = False
        ' The description is the file name without its folder and last extension:
        ' "C:\in\Report.v2.docx" gives "Report.v2".
        strDesc = Mid(FilePath, InStrRev(FilePath, IO.Path.DirectorySeparatorChar) + 1)

        If InStr(1, strDesc, ".") > 0 Then strDesc = Mid(strDesc, 1, InStrRev(strDesc, ".") - 1)

        ' Empty values fall back to type "WORD", the session user as author, and class "DOC".
        If strAppCode = "" Then strAppCode = "WORD"
        If strAuthor = "" Then strAuthor = iFldr.Database.Session.UserID
        If strClass = "" Then strClass = "DOC"

        If chkSkip.Checked = True Then
            WriteLog(flog, bolLog, "Checking to see if file already imported")
            ' The duplicate search runs only when chkSkip is ticked; otherwise the same file can
            ' be imported again.
            bDuplicated = HasFileBeenImported(iFldr, FilePath, strDesc, strAppCode)
        End If

        If bDuplicated = False Then
            Try
                myDoc = iFldr.Database.CreateDocument()
                ' A class or sub class taken from the extension map that the database rejects is
                ' replaced by the value from the form.
                If CheckClass(strClass, iFolder.Database, bolClassCheck) = False Then strClass = txtClass.Text
                If strSubClass <> "" Then
                    If CheckSubClass(strClass, strSubClass, iFolder.Database) = False Then strSubClass = txtSubClass.Text
                End If

                myDoc.Description = strDesc
                myDoc.SetAttributeByID(imProfileAttributeID.imProfileAuthor, strAuthor)
                myDoc.SetAttributeByID(imProfileAttributeID.imProfileOperator, iFolder.Database.Session.UserID)
                myDoc.SetAttributeByID(imProfileAttributeID.imProfileType, strAppCode)
                myDoc.SetAttributeByID(imProfileAttributeID.imProfileClass, strClass)
                If strSubClass <> "" Then myDoc.SetAttributeByID(imProfileAttributeID.imProfileSubClass, strSubClass)

                ' RefileDoc runs after the class is set, so a folder property IMAN___8 overrides
                ' the class chosen above.
                RefileDoc(myDoc, iFldr, True)

                myDoc3 = DirectCast(myDoc, IManDocument3)

                If chkConvertEML.Checked = True Then
                    ' Conversion replaces FilePath with the new .msg path, so that file is the one
                    ' checked in.
                    If FilePath.EndsWith(".eml", StringComparison.OrdinalIgnoreCase) = True Then
                        myRDOMail = ConvertEMLToMSG(FilePath, strEMLFilePath)
                        ' A failed conversion gives Nothing, and the .eml itself is checked in.
                        If TypeOf myRDOMail Is IDisposable Then CType(myRDOMail, IDisposable).Dispose()
                    End If
                End If

                If bDuplicated = False Then
                    ' The document is checked in from FilePath as a new document in iFldr, is not
                    ' left checked out, and its history is recorded as a new document.
                    iResult = myDoc3.CheckInExToFolderAsNewDocumentWithResults(FilePath, imCheckinOptions.imDontKeepCheckedOut,
                            iFldr,
                            imHistEvent.imHistoryNew, "SolnoTra", "New doc imported from file system", "")
                    If iResult.Succeeded = True Then
                        If myDoc3 IsNot Nothing Then
                            WriteLog(flog, bolLog, "ImportDoc2 - Success: Doc Imported (" & myDoc.Number & "): " & FilePath)
                            WriteLog(flog, bolLog, "ImportDoc2 - Type: " & myDoc.GetAttributeValueByID(imProfileAttributeID.imProfileType))
                            WriteLog(flog, bolLog, "ImportDoc2 - Get email metadata: " & chkEmailMetadata.Checked)
                            ImportDoc2 = True

                            ' The type is compared in upper case. The metadata is read from
                            ' FilePath, which points to the .msg when a conversion happened.
                            If UCase(myDoc.GetAttributeValueByID(imProfileAttributeID.imProfileType)) = "MIME" And chkEmailMetadata.Checked = True Then
                                WriteLog(flog, bolLog, "ImportDoc2 - Checking email metadata for doc number " & myDoc.Number)
                                SaveEmailMetaData2(myDoc, FilePath)
                            End If
                        Else
                            WriteLog(flog, bolLog, "ImportDoc2 - Failed: " & FilePath)
                        End If

                    Else
                        WriteLog(flog, bolLog, "Error: CheckInExToFolder command failed : " & iResult.ErrorMessage)
                    End If
                Else
                    WriteLog(flog, bolLog, "ImportDoc2 - Failed - Skipping file - possible unicode issues with filename : " & FilePath)
                End If
            Catch ex As Exception
                WriteLog(flog, bolLog, "ImportDoc2 - Error: " & ex.Message)
            End Try
        Else
            WriteLog(flog, bolLog, "File already imported, skipping")
        End If
        myDoc = Nothing
        myDoc3 = Nothing
    End Function

    ''' <summary>
    ''' Searches iFldr for documents that have the same description and type and lie in this
    ''' container, then confirms a match by rebuilding "description.extension" and comparing it with
    ''' the file name; Option Compare Text makes that comparison ignore case. For "C:\in\Memo.txt",
    ''' a result with description "Memo" gives "Memo.txt" and counts as imported. With no dot in the
    ''' path the rebuilt name ends in ".", so no match is found. A search error is logged and
    ''' returns False, so the file is imported.
    ''' </summary>
    Private Function HasFileBeenImported(ByVal iFldr As IManDocumentFolder, ByRef FilePath As String, ByVal strDesc As String,
                                     ByVal strAppCode As String) As Boolean
        Dim strExt As String = ""
        Dim strSearchFileName As String = ""
        Dim Sparms As IManProfileSearchParameters
        Dim Sdocs As IManDocuments
        Dim iDoc As IManDocument
        Dim strResDocName As String
        HasFileBeenImported = False

        Try

            If InStr(1, FilePath, ".") > 0 Then strExt = Mid(FilePath, InStrRev(FilePath, ".") + 1)
            If InStr(1, FilePath, IO.Path.DirectorySeparatorChar) > 0 Then strSearchFileName = Mid(FilePath, InStrRev(FilePath, IO.Path.DirectorySeparatorChar) + 1)
            Sparms = iFldr.Database.Session.DMS.CreateProfileSearchParameters
            Sparms.Add(imProfileAttributeID.imProfileDescription, strDesc)
            Sparms.Add(imProfileAttributeID.imProfileType, strAppCode)
            Sparms.Add(imProfileAttributeID.imProfileContainerID, iFldr.FolderID)
            Sdocs = iFldr.Database.SearchDocuments(Sparms, False)
            For Each iDoc In Sdocs
                strResDocName = iDoc.Description & "." & strExt
                If strResDocName = strSearchFileName Then
                    HasFileBeenImported = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            WriteLog(flog, bolLog, "HasFileBeenImported - Error: " & ex.Message)
        End Try
        Sdocs = Nothing
        Sparms = Nothing
    End Function

    ''' <summary>
    ''' The ASCII encoder writes one byte per character, while UTF-8 uses two to four bytes for a
    ''' non-ASCII character, so the counts differ exactly when a non-ASCII character is present:
    ''' "café" gives 4 and 5, so the result is True. Nothing gives False.
    ''' </summary>
    Private Function IsUnicode(ByVal input As String) As Boolean
        If input Is Nothing Then
            IsUnicode = False
        Else
            Dim asciiBytesCount As Integer = System.Text.Encoding.ASCII.GetByteCount(input)
            Dim utf8BytesCount As Integer = System.Text.Encoding.UTF8.GetByteCount(input)
            IsUnicode = asciiBytesCount <> utf8BytesCount
        End If
    End Function
    ''' <summary>
    ''' Converts UTF-16 to ASCII with the default replacement fallback, which writes "?" for each
    ''' character outside ASCII: "café" becomes "caf?".
    ''' </summary>
    Private Function UnicodeToAscii(ByVal unicodeString As String) As String
        Dim ascii As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim unicode As System.Text.Encoding = System.Text.Encoding.Unicode

        ' Convert the string into a byte array.
        Dim unicodeBytes As Byte() = unicode.GetBytes(unicodeString)

        ' Perform the conversion from one encoding to the other.
        Dim asciiBytes As Byte() = System.Text.Encoding.Convert(unicode, ascii, unicodeBytes)

        ' Convert the new byte[] into a char[] and then into a string.
        Dim asciiChars As Char() = New Char(ascii.GetCharCount(asciiBytes, 0, asciiBytes.Length) - 1) {}
        ascii.GetChars(asciiBytes, 0, asciiBytes.Length, asciiChars, 0)
        Dim asciiString As New String(asciiChars)

        Return asciiString
    End Function

    ''' <summary>
    ''' Copies the folder's name-value properties onto the profile by name: IMAN___8 sets the class,
    ''' IMAN___25 to IMAN___36 set Custom1 to Custom12, and IMAN___53 and IMAN___54 set Custom29 and
    ''' Custom30. Names are compared in upper case, so the "iMan___25" names written by AddNVPS
    ''' match. The folder's visibility and ACLs are then copied. Any error is logged and swallowed,
    ''' so ImportDoc2 continues with a partly set profile.
    ''' </summary>
    Private Sub RefileDoc(ByVal iDoc As IManDocument, ByVal iFldr As IManFolder, ByVal bolNewDoc As Boolean)
        Dim iProp As IManAdditionalProperty
        Dim i As Integer
        Dim iGacl As IManGroupACL
        Dim iUacl As IManUserACL
        Try
            Dim strCustom1 As String = ""
            Dim strCustom2 As String = ""
            Dim strCustom29 As String = ""
            Dim strCustom30 As String = ""

            ' Properties come in no fixed order. IMAN___26 is held in strCustom2 until IMAN___25 is
            ' seen, and Custom2 is cleared before Custom1 is set and refilled afterwards, so the
            ' child field is always written after its parent field. IMAN___53/54 handle
            ' Custom29/Custom30 the same way.
            For i = 1 To iFldr.AdditionalProperties.Count
                iProp = iFldr.AdditionalProperties.ItemByIndex(i)
                Select Case UCase(iProp.Name)
                    Case "IMAN___8"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileClass, iProp.Value)
                    Case "IMAN___25"
                        If strCustom1 = "" Then
                            strCustom1 = iProp.Value
                            iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom2, "")
                            iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom1, iProp.Value)
                            If strCustom2 <> "" Then
                                iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom2, strCustom2)
                            End If
                        End If
                    Case "IMAN___26"
                        If strCustom1 = "" Then
                            strCustom2 = iProp.Value
                        Else
                            iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom2, iProp.Value)
                        End If
                    Case "IMAN___27"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom3, iProp.Value)
                    Case "IMAN___28"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom4, iProp.Value)
                    Case "IMAN___29"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom5, iProp.Value)
                    Case "IMAN___30"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom6, iProp.Value)
                    Case "IMAN___31"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom7, iProp.Value)
                    Case "IMAN___32"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom8, iProp.Value)
                    Case "IMAN___33"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom9, iProp.Value)
                    Case "IMAN___34"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom10, iProp.Value)
                    Case "IMAN___35"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom11, iProp.Value)
                    Case "IMAN___36"
                        iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom12, iProp.Value)
                    Case "IMAN___53"
                        If strCustom29 = "" Then
                            strCustom29 = iProp.Value
                            iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom30, "")
                            iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom29, iProp.Value)
                            If strCustom30 <> "" Then
                                iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom30, strCustom30)
                            End If
                        End If
                    Case "IMAN___54"
                        If strCustom29 = "" Then
                            strCustom30 = iProp.Value
                        Else
                            iDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom30, iProp.Value)
                        End If

                End Select
            Next

            ' Each ACL list is cleared before it is refilled, so the document ends up with exactly
            ' the folder's group and user entries.
            iDoc.Security.DefaultVisibility = iFldr.Security.DefaultVisibility

            ' add group and user security permissions
            iDoc.Security.GroupACLs.Clear()
            For Each iGacl In iFldr.Security.GroupACLs
                iDoc.Security.GroupACLs.Add(iGacl.Group.Name, iGacl.Right)
            Next
            iDoc.Security.UserACLs.Clear()
            For Each iUacl In iFldr.Security.UserACLs
                iDoc.Security.UserACLs.Add(iUacl.User.Name, iUacl.Right)
            Next
        Catch ex As Exception
            WriteLog(flog, bolLog, "Refile Doc - Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an .msg copy of an .eml next to it and returns the mail item. If the .msg name is
    ''' taken, a numbered suffix is added: with "a.msg" and "a_1.msg" present the target is
    ''' "a_2.msg". On success strImportfile becomes the .msg path; on error it is reset to the .eml
    ''' path and Nothing is returned. strEMLPath always receives the original path.
    ''' </summary>
    Private Function ConvertEMLToMSG(ByRef strImportfile As String, ByRef strEMLPath As String) As Redemption.RDOMail
        Dim i As Integer = 0
        Dim myRDOSession As New Redemption.RDOSession
        Dim newImportfile As String = Replace(strImportfile, ".eml", ".msg")
        strEMLPath = strImportfile
        Try
            While IO.File.Exists(newImportfile)
                i += 1
                newImportfile = Replace(strImportfile, ".eml", "_" & i.ToString & ".msg")
            End While
            Dim myRDOMail As Redemption.RDOMail = myRDOSession.GetMessageFromMsgFile(newImportfile, True)

            myRDOMail.Import(strEMLPath, 1024)
            myRDOMail.Save()
            ConvertEMLToMSG = myRDOMail
            strImportfile = newImportfile
        Catch ex As Exception
            WriteLog(flog, bolLog, "ConvertEMLToMSG - Error: " & ex.Message)
            ConvertEMLToMSG = Nothing
            strImportfile = strEMLPath
        End Try
        myRDOSession = Nothing

    End Function

    ''' <summary>
    ''' Reads the message file and copies its fields into the profile, then saves the profile with
    ''' Update. The subject becomes the description, capped at 254 characters, and the sender, To
    ''' and CC go into Custom13, Custom14 and Custom15, capped at 96 characters. The sent and
    ''' received times go into Custom21 and Custom22. Empty strings are skipped, and non-ASCII text
    ''' is reduced unless AllowUnicodeData is set. MAPIUtils is cleaned up on every path.
    ''' </summary>
    Private Sub SaveEmailMetaData2(ByVal pDoc As IManDocument, ByVal msgfile As String)
        Dim myMAPIUtils As New Redemption.MAPIUtils
        Dim email As Redemption.MessageItem
        Try
            ' Dir returns "" when the file is missing, and the method then does nothing.
            If Dir(msgfile) <> "" Then
                email = myMAPIUtils.GetItemFromMsgFile(msgfile, False)
                If email IsNot Nothing Then
                    Dim strSubject As String = email.Subject
                    If IsUnicode(strSubject) = True And AllowUnicodeData = False Then
                        strSubject = UnicodeToAscii(strSubject)
                    End If
                    ' A 300-character subject keeps its first 254 characters.
                    If Len(strSubject) > 254 Then strSubject = Mid(strSubject, 1, 254)
                    WriteLog(flog, bolLog, "Subject: " & strSubject)
                    If strSubject <> "" Then pDoc.SetAttributeByID(imProfileAttributeID.imProfileDescription, strSubject)

                    Dim strFrom As String = email.SenderName
                    If IsUnicode(strFrom) = True And AllowUnicodeData = False Then
                        strFrom = UnicodeToAscii(strFrom)
                    End If
                    If Len(strFrom) > 96 Then strFrom = Mid(strFrom, 1, 96)
                    WriteLog(flog, bolLog, "From: " & strFrom)
                    If strFrom <> "" Then pDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom13, strFrom)

                    Dim strTo As String = email.To
                    If IsUnicode(strTo) = True And AllowUnicodeData = False Then
                        strTo = UnicodeToAscii(strTo)
                    End If
                    If Len(strTo) > 96 Then strTo = Mid(strTo, 1, 96)
                    WriteLog(flog, bolLog, "to: " & strTo)
                    If strTo <> "" Then pDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom14, strTo)

                    Dim strCc As String = email.CC
                    If IsUnicode(strCc) = True And AllowUnicodeData = False Then
                        strCc = UnicodeToAscii(strCc)
                    End If
                    If Len(strCc) > 96 Then strCc = Mid(strCc, 1, 96)
                    WriteLog(flog, bolLog, "CC: " & strCc)
                    If strCc <> "" Then pDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom15, strCc)

                    WriteLog(flog, bolLog, "Date Sent : " & email.SentOn)
                    If IsDate(email.SentOn) = True Then
                        pDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom21, email.SentOn)
                    End If
                    WriteLog(flog, bolLog, "Date received : " & email.ReceivedTime)
                    If IsDate(email.ReceivedTime) = True Then
                        pDoc.SetAttributeByID(imProfileAttributeID.imProfileCustom22, email.ReceivedTime)
                    End If

                    If email.Attachments.Count > 0 Then
                        ' Only sets the flag when attachments exist; it never clears it.
                        pDoc.HasAttachments = True
                    End If

                    pDoc.Update()
                    WriteLog(flog, bolLog, "Doc Updated with email metadata, doc number:  " & pDoc.Number)
                    ' In move mode Delete is called on the message item after the profile is
                    ' saved.
                    If bolMoveDoc = True Then       'Moving the msg file so need to delete
                        email.Delete()
                    End If
                End If
            End If

        Catch ex As Exception
            WriteLog(flog, bolLog, "SaveEmailMetaData (" & pDoc.Number & ") : " & ex.Message)
        End Try
        email = Nothing
        myMAPIUtils.Cleanup()
        myMAPIUtils = Nothing
    End Sub
    ''' <summary>
    ''' An exact-match search can still return several users, so the name is confirmed with
    ''' ItemByName; no results give False.
    ''' </summary>
    Private Function CheckAuthor(ByVal strS As String, ByVal idb As IManDatabase) As Boolean
        Dim iUsers As IManUsers
        iUsers = idb.SearchUsers(strS, imSearchAttributeType.imSearchExactMatch, True)
        If iUsers.Count > 0 Then
            If iUsers.ItemByName(strS) IsNot Nothing Then
                CheckAuthor = True
            Else
                CheckAuthor = False
            End If
        Else
            CheckAuthor = False
        End If
        iUsers = Nothing
    End Function
    ''' <summary>
    ''' Looks up the class the same way as CheckAuthor and reports through the ByRef flag whether it
    ''' needs a sub class. The flag is left untouched when the class is not found.
    ''' </summary>
    Private Function CheckClass(ByVal strS As String, ByVal idb As IManDatabase, ByRef bolSubClassRequired As Boolean) As Boolean
        Dim iDocClasses As IManDocumentClasses
        Dim iDocClass As IManDocumentClass
        iDocClasses = idb.SearchDocumentClasses(strS, imSearchAttributeType.imSearchExactMatch, True)
        If iDocClasses.Count > 0 Then
            iDocClass = iDocClasses.ItemByName(strS)
            If iDocClass IsNot Nothing Then
                CheckClass = True
                bolSubClassRequired = iDocClass.SubClassRequired
            Else
                CheckClass = False
            End If
        Else
            CheckClass = False
        End If
        iDocClass = Nothing
        iDocClasses = Nothing
    End Function
    ''' <summary>
    ''' Lists every sub class of the parent with the "%" pattern and compares the names in upper
    ''' case. A missing parent or an empty list gives False.
    ''' </summary>
    Private Function CheckSubClass(ByVal strP As String, ByVal strS As String, ByVal idb As IManDatabase) As Boolean
        CheckSubClass = False
        Dim iDocClasses As IManDocumentClasses
        Dim iDocSubClasses As IManDocumentClasses
        Dim iDocClass As IManDocumentClass
        iDocClasses = idb.SearchDocumentClasses(strP, imSearchAttributeType.imSearchExactMatch, True)
        If iDocClasses.Count > 0 Then
            iDocClass = iDocClasses.ItemByName(strP)
            If iDocClass IsNot Nothing Then
                iDocSubClasses = iDocClass.GetSubClasses("%", imSearchAttributeType.imSearchBoth, True)
                If iDocSubClasses.Count > 0 Then
                    For Each IC As IManDocumentClass In iDocSubClasses
                        If UCase(IC.Name) = UCase(strS) Then
                            CheckSubClass = True
                        End If
                    Next
                Else
                    CheckSubClass = False
                End If
            Else
                CheckSubClass = False
            End If
        Else
            CheckSubClass = False
        End If
        iDocSubClasses = Nothing
        iDocClass = Nothing
        iDocClasses = Nothing
    End Function

    ''' <summary>
    ''' Maps a file's directory path to a document folder below iFolder. A shortcut in iFolder is
    ''' first resolved, and the resolved folder replaces the shared iFolder. Both paths are split on
    ''' the separator. For root "C:\Data\Clients" and file "C:\Data\Clients\North\Letters\a.doc",
    ''' the root name "Clients" is found at index 2, and FindDocFolder is called for "Clients",
    ''' "North" and "Letters" in turn; the last of these is returned. A root without a separator
    ''' returns Nothing.
    ''' </summary>
    Private Function LocateFolder(ByVal strRootPath As String, ByVal strFullPath As String, ByVal iSelectedFolder As IManFolder) As IManFolder
        Dim strDir() As String
        Dim strFolder() As String
        Dim strRootName As String
        Dim V As Integer
        Dim X As Integer
        Dim ObjType As imObjectType
        Dim iFol As IManFolder = Nothing

        If iFolder.ObjectType.ObjectType = imObjectType.imTypeFolderShortcut Then
            iFolder = DirectCast(iFolder, IManFolderShortcut).Resolve
        End If

        ObjType = iFolder.ObjectType.ObjectType

        strDir = Split(strRootPath, IO.Path.DirectorySeparatorChar, , CompareMethod.Text)
        strFolder = Split(strFullPath, IO.Path.DirectorySeparatorChar, , CompareMethod.Text)
        If UBound(strDir) > 0 Then
            strRootName = strDir(UBound(strDir))
            For V = UBound(strDir) To UBound(strFolder)
                ' The first segment from the root's depth on that equals the root's last name is the
                ' start. If none matches, X stays 0 and the walk starts at the drive segment.
                If UCase(strFolder(V)) = UCase(strRootName) Then
                    X = V
                    Exit For
                End If
            Next

            iFol = iFolder
            ' The walk stops before the last segment, the file name, so every segment it visits is
            ' a directory.
            For V = X To UBound(strFolder) - 1
                iFol = FindDocFolder(iFol, strFolder(V))
                ' When the user declines a private folder, the walk stops and the folder reached
                ' so far, possibly Nothing, is returned.
                If bolProcessing = False Then Exit For
            Next
        End If
        LocateFolder = iFol
    End Function

    ''' <summary>
    ''' Returns the subfolder of iFldr with the given name, ignoring case, creating it when it is
    ''' missing. Each new folder is saved and then filled with name-value properties by AddNVPS. It
    ''' returns Nothing when the user refuses a private folder, after clearing bolProcessing.
    ''' </summary>
    Private Function FindDocFolder(ByVal iFldr As IManFolder, ByVal strFolderName As String) As IManFolder
        Dim iFol As IManFolder
        Dim iDocFolder As IManFolder
        Dim bolFolderExist As Boolean
        Dim iSubFolders As IManDocumentFolders
        FindDocFolder = Nothing

        WriteLog(flog, bolLog, "Checking for folder " & strFolderName & " in existing folder " & iFldr.Name)
        bolFolderExist = False
        ' The selected folder is reused when its own name matches, so importing "C:\Clients" into a
        ' WorkSite folder "Clients" does not nest "Clients\Clients". Below it, a subfolder of the
        ' same name as its parent is found or created as any other.
        If UCase(iFldr.Name) = UCase(strFolderName) And iFldr Is iFolder Then
            iDocFolder = iFldr
        Else
            For Each iFol In iFldr.SubFolders
                If UCase(iFol.Name) = UCase(strFolderName) Then
                    bolFolderExist = True
                    WriteLog(flog, bolLog, "Folder already exists")
                    iDocFolder = iFol
                    Exit For
                End If
            Next


            If bolFolderExist = False Then
                WriteLog(flog, bolLog, "Attempting to create folder " & strFolderName)
                iSubFolders = iFldr.SubFolders
                ' Creation options are tried in this order: a role that may create public folders
                ' gives an inheriting folder; otherwise a database that allows public folders
                ' gives a plain folder set to inherit; otherwise an inheriting parent gives an
                ' inheriting child; otherwise a private folder is created after confirmation.
                If CBool(iFldr.Database.GetUser(iFldr.Database.Session.UserID).Role.GetRoleValueByID(imRoleAttributeID.imRoleFolderCreatePublicFolder)) = True Then
                    iDocFolder = iSubFolders.AddNewDocumentFolderInheriting(strFolderName, "")
                    WriteLog(flog, bolLog, "Folder created")
                Else
                    If iFldr.Database.IsOperationAllowed(imDatabaseOperation.imDatabaseCreatePublicFolder) = True Then
                        iDocFolder = iSubFolders.AddNewDocumentFolder(strFolderName, "")
                        WriteLog(flog, bolLog, "Folder created")
                        iDocFolder.Security.Inherited = True
                        iDocFolder.Update()
                    Else
                        If iFldr.Security.Inherited = True Then
                            iDocFolder = iSubFolders.AddNewDocumentFolderInheriting(strFolderName, "")
                        Else
                            If bolCreatePrivateFolders = False Then
                                Dim i As MsgBoxResult
                                ' The question appears at most once per run, because a Yes sets
                                ' bolCreatePrivateFolders.
                                i = MsgBox("This will create a Private folder beneath the " & iFldr.Name & " folder" & vbCrLf & vbCrLf & "Do you want to continue?", MsgBoxStyle.YesNo, "Warning! Private folder will be created")
                                If i = MsgBoxResult.No Then
                                    bolProcessing = False
                                    Exit Function
                                Else
                                    bolCreatePrivateFolders = True
                                End If
                            End If
                            iDocFolder = iSubFolders.AddNewDocumentFolder(strFolderName, "")
                            WriteLog(flog, bolLog, "Private folder created")
                        End If
                    End If
                End If
                iDocFolder.Update()
                AddNVPS(iDocFolder)
            End If
            WriteLog(flog, bolLog, "Finished FindDocFolder routine")
            iSubFolders = Nothing
        End If
        FindDocFolder = iDocFolder
    End Function

    ''' <summary>
    ''' Replaces a new folder's name-value properties. Under a workspace or tab, the workspace's
    ''' profile attributes with IDs 25 to 36 are stored as "iMan___25" to "iMan___36"; under a
    ''' document folder, the parent's properties are copied. Under any other parent the properties
    ''' are only cleared. RefileDoc later turns these names into document fields.
    ''' </summary>
    Private Sub AddNVPS(ByRef objDocFolder As IManFolder)
        Dim iNVP As IManAdditionalProperty
        Dim i As Integer

        WriteLog(flog, bolLog, "Attempting to add NVPS data")
        If objDocFolder IsNot Nothing Then
            objDocFolder.AdditionalProperties.Clear()
            WriteLog(flog, bolLog, "Clearing current NVPS data")
            Select Case objDocFolder.Parent.ObjectType.ObjectType
                Case imObjectType.imTypeWorkspace, imObjectType.imTypeTab 'WS level has same NVPS as private folders
                    WriteLog(flog, bolLog, "Adding NVPS from workspace metdata fields")
                    'populate metadata fields
                    For i = 25 To 36
                        If objDocFolder.Workspace.GetAttributeValueByID(CType(i, imProfileAttributeID)) <> "" Then
                            ' Str adds a leading space, which Trim removes: 25 gives "iMan___25".
                            ' Empty attributes get no property.
                            objDocFolder.AdditionalProperties.Add("iMan___" & Trim(Str(i)), CStr(objDocFolder.Workspace.GetAttributeValueByID(CType(i, imProfileAttributeID))))
                            WriteLog(flog, bolLog, "Adding NVPS: iMan___" + Trim(Str(i)) + " - " + objDocFolder.Workspace.GetAttributeValueByID(CType(i, imProfileAttributeID)))
                        End If
                    Next
                Case imObjectType.imTypeDocumentFolder
                    'Get NVPS from parent foldder
                    WriteLog(flog, bolLog, "Adding NVPS from parent folder")
                    For Each iNVP In objDocFolder.Parent.AdditionalProperties
                        objDocFolder.AdditionalProperties.Add(iNVP.Name, iNVP.Value)
                        WriteLog(flog, bolLog, "Adding NVPS: " & iNVP.Name & " - " & iNVP.Value)
                    Next
            End Select
            objDocFolder.Update()
        End If
    End Sub
    ''' <summary>
    ''' Defaults the author to the session user, shows the root-first path of iFolder, and sets the
    ''' move, email and class controls from the registry.
    ''' </summary>
    Private Sub frmImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iFol As IManFolder
        Dim strPath As String

        txtAuthor.Text = iFolder.Database.Session.UserID
        iFol = iFolder
        strPath = ""
        Do While iFol.IsRootLevelFolder = False
            If strPath = "" Then
                strPath = iFol.Name
            Else
                strPath = iFol.Name & "\" & strPath
            End If
            iFol = iFol.Parent
        Loop
        strPath = iFol.Name & "\" & strPath

        lblVersion.Text = Me.GetType().Assembly.GetName().Version.ToString()
        lblFolderName.Text = strPath

        ' The user value wins, then the machine value, and the default is "N". Because of Option
        ' Compare Text, "n" also selects copy; any other value selects move.
        DeleteOriginalDocOnImport = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "DeleteOriginalDocOnImport", ""))
        If DeleteOriginalDocOnImport = "" Then DeleteOriginalDocOnImport = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\", "DeleteOriginalDocOnImport", "N"))

        If DeleteOriginalDocOnImport = "N" Then
            optCopy.Checked = True
            bolMoveDoc = False
        Else
            optMove.Checked = True
            bolMoveDoc = True
        End If

        ' These two options are read from the user key only, default to "N", and only "Y" in any
        ' case ticks the box.
        ExtractEmailMetadata = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "ExtractEmailMetadata", "N"))

        If ExtractEmailMetadata.ToUpper = "Y" Then
            chkEmailMetadata.Checked = True
        Else
            chkEmailMetadata.Checked = False
        End If

        ConvertToMSG = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "ConvertToMSG", "N"))
        If ConvertToMSG.ToUpper = "Y" Then
            chkConvertEML.Checked = True
        Else
            chkConvertEML.Checked = False
        End If

        Dim strDefDocClass As String = ""
        ' The class comes from the user key, then the machine key, and defaults to "DOC".
        strDefDocClass = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\",
                                                            "DefaultDocClass", ""))
        If strDefDocClass = "" Then
            strDefDocClass = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\",
                                                            "DefaultDocClass", "DOC"))
        End If
        txtClass.Text = strDefDocClass
        ' The stored class is validated at once, so a class that no longer exists raises a message
        ' and is cleared when the form loads.
        SubClassRequiredCheck()
    End Sub
    Private Sub txtClass_LostFocus(sender As Object, e As EventArgs) Handles txtClass.LostFocus
        SubClassRequiredCheck()
    End Sub

    Private Sub txtClass_Validated(sender As Object, e As EventArgs) Handles txtClass.Validated
        SubClassRequiredCheck()
    End Sub
    ''' <summary>
    ''' An empty class does nothing. For a class found in the database, the sub class label turns
    ''' red and the marker image shows when a sub class is required. An unknown class is reported,
    ''' cleared, and focused again. Both the LostFocus and Validated handlers call this, so each
    ''' database lookup can run twice when the user leaves the box.
    ''' </summary>
    Private Sub SubClassRequiredCheck()
        Dim bolSubClass As Boolean

        If txtClass.Text <> "" Then
            If CheckClass(txtClass.Text, iFolder.Database, bolSubClass) = True Then
                If bolSubClass = True Then
                    lblSubClass.ForeColor = Color.Red
                    imgSubClass.Visible = True
                Else
                    lblSubClass.ForeColor = Color.Black
                    imgSubClass.Visible = False
                End If
            Else
                MsgBox("Invalid Doc Class")
                txtClass.Text = ""
                txtClass.Focus()
            End If
        End If
    End Sub

    Private Sub chkConvertEML_CheckedChanged(sender As Object, e As EventArgs) Handles chkConvertEML.CheckedChanged
        ' The label is visible exactly while EML conversion is ticked.
        If chkConvertEML.Checked = True Then
            lblConvertEML.Visible = True
        Else
            lblConvertEML.Visible = False
        End If
    End Sub

End Class
