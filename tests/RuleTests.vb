Imports Com.Interwoven.WorkSite.iManage

''' <summary>The rules and error paths that the import jobs rest on.</summary>
Public Class RuleTests
    Inherits TestBase

    <Fact>
    Public Sub OKRefusesARunThatCannotBeDone()
        SetMachine("Extensions", "txt,WORD")
        MakeFiles("In/a.txt", "a")
        Dim strIn As String = IO.Path.Combine(Temp, "In")
        ' Each case gives a source path, an optional change made to the form before OK (Nothing
        ' leaves it as loaded), and the single message expected. The EXCEL case changes the
        ' machine extensions rather than the form, so the application check is made against that
        ' setting when OK is pressed.
        Dim cases As New List(Of Tuple(Of String, Action(Of frmImport), String)) From {
            Tuple.Create(Of String, Action(Of frmImport), String)("", Nothing, "Please select a folder to import"),
            Tuple.Create(Of String, Action(Of frmImport), String)("/nonexistent", Nothing, "Directory /nonexistent does not exist"),
            Tuple.Create(Of String, Action(Of frmImport), String)(strIn & "X", Nothing, "Directory " & strIn & "X does not exist"),
            Tuple.Create(Of String, Action(Of frmImport), String)(strIn, Sub(f) f.txtAuthor.Text = "", "You must select an author"),
            Tuple.Create(Of String, Action(Of frmImport), String)(strIn, Sub(f) f.txtSubClass.Text = "NOPE", "Document Sub Class: NOPE is invalid in database: TESTDB"),
            Tuple.Create(Of String, Action(Of frmImport), String)(strIn, Sub(f) f.txtAuthor.Text = "NOPE", "Author: NOPE is invalid in database: TESTDB"),
            Tuple.Create(Of String, Action(Of frmImport), String)(strIn, Sub(f) SetMachine("Extensions", "txt,WORD|xls,EXCEL"), "Application: EXCEL for extension xls is invalid in database: TESTDB"),
            Tuple.Create(Of String, Action(Of frmImport), String)(strIn, Sub(f) f.txtClass.Text = "NOPE", "Document Class: NOPE is invalid in database: TESTDB")}
        For Each c In cases
            Dim frm As frmImport = Import(c.Item1, c.Item2)
            Assert.Equal({c.Item3}, UI.Messages)
            ' The button text still reading "OK" shows that the run never started for any refused
            ' case.
            Assert.Equal("OK", frm.btnOK.Text)
        Next
        ' No refused case left a folder behind.
        Assert.Empty(Folder().SubFolders)
    End Sub

    <Fact>
    Public Sub TemporaryEmptyHiddenAndExcludedFilesAreSkippedAndNoExtensionIsWord()
        ' txt is mapped to ACROBAT, so the WORD type expected for noext can only come from its
        ' having no extension.
        SetMachine("Extensions", "txt,ACROBAT")
        ' Six files are made: ok.txt imports, noext imports as WORD, and the other four should
        ' each be refused: a name starting with "~", zero bytes, a name starting with ".", and an
        ' extension missing from the list.
        MakeFiles("In/ok.txt", "a", "In/~temp.txt", "a", "In/zero.txt", "", "In/.hidden.txt", "a", "In/excluded.xyz", "a", "In/noext", "a")
        Import(IO.Path.Combine(Temp, "In"))
        Dim found As Dictionary(Of String, IManDocument) = Docs(Folder("In"))
        Assert.Equal({"noext", "ok"}, found.Keys.OrderBy(Function(k) k))
        Assert.Equal("WORD", found("noext").GetAttributeValueByID(imProfileAttributeID.imProfileType))
        ' The four refused files are ~temp.txt, zero.txt, .hidden.txt and excluded.xyz.
        Assert.Equal(4, lngTotalFailedFileCount)
    End Sub

    <Fact>
    Public Sub MoveDeletesTheSourcesAndTheConvertedMail()
        SetMachine("Extensions", "txt,WORD|eml,MIME")
        ' The mail has a Subject header, and the document name expected below ("Hello") is taken
        ' from it.
        MakeFiles("In/a.txt", "a", "In/mail.eml", "Subject: Hello" & vbCrLf & "From: a@example.com" & vbCrLf & vbCrLf & "Body")
        Import(IO.Path.Combine(Temp, "In"), Sub(frm)
                                                frm.optMove.Checked = True
                                                frm.chkConvertEML.Checked = True
                                                frm.chkEmailMetadata.Checked = True
                                            End Sub)
        Assert.Equal({"a", "Hello"}, Docs(Folder("In")).Keys.OrderBy(Function(k) k))
        ' An empty source folder after a move shows that both originals were deleted and that no
        ' converted copy of the mail was left there.
        Assert.Empty(IO.Directory.GetFiles(IO.Path.Combine(Temp, "In")))
    End Sub

    <Fact>
    Public Sub EmptyFoldersAreCreatedOnlyWhenAsked()
        SetMachine("Extensions", "txt,WORD")
        MakeFiles("In/Full/a.txt", "a")
        IO.Directory.CreateDirectory(IO.Path.Combine(Temp, "In", "Empty"))
        ' The first run is made without chkEmptyFolders, so the empty directory is ignored.
        Import(IO.Path.Combine(Temp, "In"))
        Assert.Equal({"Full"}, Folder("In").SubFolders.Select(Function(f) f.Name))
        Import(IO.Path.Combine(Temp, "In"), Sub(frm) frm.chkEmptyFolders.Checked = True)
        ' After the second run, Full still appears only once, so the existing folder is reused and
        ' only Empty is added.
        Assert.Equal({"Empty", "Full"}, Folder("In").SubFolders.Select(Function(f) f.Name).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub FilesAlreadyImportedAreSkippedWhenAsked()
        SetMachine("Extensions", "txt,WORD")
        MakeFiles("In/a.txt", "a", "In/Sub/b.txt", "b")
        ' The same tree is imported twice with chkSkip on, and the second run must find every file
        ' already present.
        For i As Integer = 1 To 2
            Import(IO.Path.Combine(Temp, "In"), Sub(frm) frm.chkSkip.Checked = True)
        Next
        ' Zero files shows that the total covers only the last run, where both files were skipped.
        Assert.Equal(0, lngTotalFileCount)
        Assert.Single(Docs(Folder("In")))
        Assert.Single(Docs(Folder("In", "Sub")))
    End Sub

    <Fact>
    Public Sub TheUpperLimitStopsARunOrAsksFirst()
        SetMachine("Extensions", "txt,WORD")
        SetMachine("UpperLimit", "3")
        ' Three files are spread over In and In/Sub, so the count reaches 3 only if subfolders are
        ' counted, which with a limit of 3 is enough to trigger it.
        MakeFiles("In/a.txt", "a", "In/b.txt", "b", "In/Sub/c.txt", "c")
        Dim strIn As String = IO.Path.Combine(Temp, "In")
        Import(strIn)
        Assert.Equal({"Attempting to import  3 files. Contact IT helpdesk to perform this operation"}, UI.Messages)
        SetMachine("StopImportOnUpperLimit", "N")
        ' With StopImportOnUpperLimit set to "N", the limit becomes a question, and the answer
        ' delegate supplies the reply.
        Import(strIn, answer:=Function(s) "No")
        Assert.Equal({"This will import 3 files. Do you want to proceed ?"}, UI.Messages)
        Assert.Empty(Folder().SubFolders)
        ' Answering Yes lets the run go ahead, and all three files are imported.
        Import(strIn, answer:=Function(s) "Yes")
        Assert.Equal(3, lngTotalFileCount)
    End Sub

    <Fact>
    Public Sub TrialModeRefusesMoreThanFiftyFiles()
        bolTrial = True
        SetMachine("Extensions", "txt,WORD")
        ' Fifty-one files are made, one more than the trial allows.
        For i As Integer = 1 To 51
            MakeFiles("In/f" & i & ".txt", "x")
        Next
        Import(IO.Path.Combine(Temp, "In"))
        Assert.Equal({"<trial notice>", "Attempting to import 51 files"}, UI.Messages)
        Assert.Empty(Folder().SubFolders)
    End Sub

    ''' <summary>Imports In/A/a.txt on a DMS with these flags; gives the new folder In.</summary>
    Private Function CreateFolders(ByVal strDbPublic As String, ByVal strRolePublic As String, ByVal strInherited As String,
                                   Optional ByVal strAnswer As String = "Yes") As IManFolder
        ' The three flags go to LoadDms in the order database public, role public, inherited.
        LoadDms(strDbPublic, strRolePublic, strInherited)
        SetMachine("Extensions", "txt,WORD")
        MakeFiles("In/A/a.txt", "a")
        ' The answer is given to any question the run asks, such as the private-folder
        ' confirmation.
        Import(IO.Path.Combine(Temp, "In"), answer:=Function(s) strAnswer)
        ' This is Nothing when In was not created, which the refused case relies on.
        Return Folder().SubFolders.ItemByName("In")
    End Function

    <Fact>
    Public Sub FoldersAreCreatedByRoleThenDatabaseThenInheritanceElsePrivateOnceConfirmed()
        ' With only the role flag set, the new folder gets the LEGAL group.
        Assert.Equal({"LEGAL"}, CreateFolders("N", "Y", "N").Security.GroupACLs.Select(Function(a) a.Group.Name))
        Dim iPublic As IManFolder = CreateFolders("Y", "N", "N")
        ' With only the database flag set, the folder inherits its security and carries no group
        ' ACLs of its own.
        Assert.True(iPublic.Security.Inherited)
        Assert.Empty(iPublic.Security.GroupACLs)
        Assert.Equal({"LEGAL"}, CreateFolders("N", "N", "Y").Security.GroupACLs.Select(Function(a) a.Group.Name))
        ' Messages hold only the last run, so this checks just the inheritance case, which asked
        ' nothing.
        Assert.Equal({"Finished"}, UI.Messages)

        ' With no flag set, the run asks before making a private folder, and the default Yes goes
        ' ahead.
        Dim iPrivate As IManFolder = CreateFolders("N", "N", "N")
        Assert.Equal({"This will create a Private folder beneath the Letters folder" & vbCrLf & vbCrLf & "Do you want to continue?", "Finished"}, UI.Messages)
        Assert.False(iPrivate.Security.Inherited)
        Assert.Single(Docs(iPrivate.SubFolders.ItemByName("A")))

        ' Answering No creates no folder and imports nothing.
        Assert.Null(CreateFolders("N", "N", "N", "No"))
        Assert.Equal(0, lngTotalFileCount)
    End Sub

    <Fact>
    Public Sub FilesModeIsRefusedForAFolderThatTakesNoDocuments()
        ' The target is set straight to Documents, which per the expected message takes no
        ' documents, so files mode must be refused before any file is counted.
        iFolder = Dms.GetFolder("Documents")
        MakeFiles("In/a.txt", "a")
        Import("", Sub(frm) frm.btnAdvanced.PerformClick(), Pick(IO.Path.Combine(Temp, "In"), "a.txt"))
        Assert.Equal({"You cannot import files to the folder Documents" & vbCrLf & vbCrLf & "The folder needs to be a document folder"}, UI.Messages)
        Assert.Equal(0, lngTotalFileCount)
    End Sub
End Class
