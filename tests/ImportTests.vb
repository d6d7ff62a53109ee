Imports Com.Interwoven.WorkSite.iManage

''' <summary>The import dialog's jobs, each run through its own handlers on a DMS and files made here.</summary>
Public Class ImportTests
    Inherits TestBase

    ''' <summary>
    ''' The user settings and the machine default class are written before the form is built, so the
    ''' dialog picks them up when it loads. A "Y" for DeleteOriginalDocOnImport comes back as
    ''' optMove checked, and ExtractEmailMetadata and ConvertToMSG come back as the two email boxes
    ''' checked plus a visible convert label.
    ''' </summary>
    <Fact>
    Public Sub DialogOpensWithUserFolderPathAndSettings()
        SetUser("DeleteOriginalDocOnImport", "Y")
        SetUser("ExtractEmailMetadata", "Y")
        SetUser("ConvertToMSG", "Y")
        SetMachine("DefaultDocClass", "CORR")
        ' Values are gathered inside UI.Run and compared only after it returns, so the assertion
        ' runs once the form has closed. Their order must match the expected array on the Assert
        ' line.
        Dim shown As New List(Of Object)
        UI.Run(Sub()
                   Dim frm As New frmImport
                   frm.Show()
                   shown.AddRange({frm.txtAuthor.Text, frm.lblFolderName.Text, frm.optMove.Checked, frm.chkEmailMetadata.Checked,
                                   frm.chkConvertEML.Checked, frm.lblConvertEML.Visible, frm.txtClass.Text, frm.imgSubClass.Visible})
                   frm.Close()
               End Sub)
        Assert.Equal(New Object() {"JSMITH", "Matter\Documents\Letters", True, True, True, True, "CORR", True}, shown)
    End Sub

    <Fact>
    Public Sub StandardImportCreatesTheTreeWithProfilesMetadataAndRights()
        ' Entries are split by "|" and read as extension,type[,class[:subclass]], so pdf gives
        ' type ACROBAT, class CORR and subclass LETTER, doc gives WORD with class DOC, and txt
        ' gives only the type WORD.
        SetMachine("Extensions", "txt,WORD|doc,WORD,DOC|pdf,ACROBAT,CORR:LETTER")
        MakeFiles("Clients/top.txt", "t", "Clients/A/a.doc", "a", "Clients/A/B/b.pdf", "b")
        ' Only the author is changed, so the operator is still the logged-in JSMITH while the
        ' author becomes MJONES.
        Import(IO.Path.Combine(Temp, "Clients"), Sub(frm) frm.txtAuthor.Text = "MJONES")
        Assert.Equal({"Finished"}, UI.Messages)
        ' Each source subfolder becomes a DMS folder at the same depth, and each document is keyed
        ' by its file name without the extension.
        Assert.Equal({"top"}, Docs(Folder("Clients")).Keys)
        Assert.Equal({"a"}, Docs(Folder("Clients", "A")).Keys)
        Dim iDoc As IManDocument = Docs(Folder("Clients", "A", "B"))("b")
        Assert.Equal({"ACROBAT", "CORR", "LETTER", "MJONES", "JSMITH", "CLIENT", "MATTER"},
                     {imProfileAttributeID.imProfileType, imProfileAttributeID.imProfileClass, imProfileAttributeID.imProfileSubClass,
                      imProfileAttributeID.imProfileAuthor, imProfileAttributeID.imProfileOperator,
                      imProfileAttributeID.imProfileCustom1, imProfileAttributeID.imProfileCustom2}.Select(Function(id) iDoc.GetAttributeValueByID(id)))
        Assert.Equal("Private", iDoc.Security.DefaultVisibility)
        Assert.Equal({"LEGAL=ReadWrite"}, iDoc.Security.GroupACLs.Select(Function(a) a.Group.Name & "=" & a.Right))
        Assert.Equal({"MJONES=Read"}, iDoc.Security.UserACLs.Select(Function(a) a.User.Name & "=" & a.Right))
        Assert.Equal("DOC", Docs(Folder("Clients", "A"))("a").GetAttributeValueByID(imProfileAttributeID.imProfileClass))

        ' Importing the nested path Docs/Work/Docs creates a single folder named after the last
        ' path segment, not the whole chain.
        MakeFiles("Docs/Work/Docs/w.txt", "w")
        Import(IO.Path.Combine(Temp, "Docs", "Work", "Docs"))
        Assert.Equal({"w"}, Docs(Folder("Docs")).Keys)
    End Sub

    <Fact>
    Public Sub AdvancedSelectionImportsTheFilesPickedOrEachFolderPicked()
        SetMachine("Extensions", "txt,WORD")
        MakeFiles("In/one.txt", "1", "In/two.txt", "2", "In/three.txt", "3", "In/D1/x.txt", "x", "In/D2/E/y.txt", "y", "In/D3/z.txt", "z")
        Dim strIn As String = IO.Path.Combine(Temp, "In")
        ' The path is empty because the Advanced button fills txtImportDir with a placeholder, and
        ' Pick answers the file viewer that the button opens.
        Import("", Sub(frm)
                       frm.btnAdvanced.PerformClick()
                       Assert.Equal("<Advanced Selection - Files>", frm.txtImportDir.Text)
                   End Sub, Pick(strIn, "one.txt", "three.txt"))
        ' When files are picked, they land straight in the target folder and no subfolder is made.
        Assert.Equal({"one", "three"}, Docs(Folder()).Keys.OrderBy(Function(k) k))
        Assert.Empty(Folder().SubFolders)

        ' When folders are picked, each one is copied with its own subtree, so D2/E is nested, and
        ' the unpicked D3 is left out.
        Import("", Sub(frm) frm.btnAdvanced.PerformClick(), Pick(strIn, "D1", "D2"))
        Assert.Equal({"x"}, Docs(Folder("D1")).Keys)
        Assert.Equal({"y"}, Docs(Folder("D2", "E")).Keys)
        Assert.Null(Folder().SubFolders.ItemByName("D3"))
    End Sub

    <Fact>
    Public Sub AdvancedViewerRefusesMixedOrEmptySelectionsAndKeepsItsState()
        MakeFiles("In/one.txt", "1", "In/D1/x.txt", "x")
        Dim strIn As String = IO.Path.Combine(Temp, "In")
        Dim iStep As Integer = 0
        ' Advanced is clicked twice, and the second handler below is called once for each click,
        ' which iStep counts.
        UI.Run(Sub()
                   Dim frm As New frmImport
                   frm.Show()
                   frm.btnAdvanced.PerformClick()
                   frm.btnAdvanced.PerformClick()
                   ' Both viewer sessions end in Cancel, so no selection reaches the form and the
                   ' path box is left empty.
                   Assert.Equal("", frm.txtImportDir.Text)
                   frm.Close()
               End Sub,
               Sub(dlg)
                   Dim viewer As ExplorerStyleViewer = dlg
                   iStep += 1
                   If iStep = 1 Then
                       Pick(strIn)(dlg)
                       ' All items are selected, one file and one folder, so pressing OK should be
                       ' refused as a mixed selection, after which Cancel closes the viewer.
                       viewer.lstFiles.Items.Cast(Of ListViewItem).ToList().ForEach(Sub(i) i.Selected = True)
                       viewer.btnOK.PerformClick()
                       viewer.btnCancel.PerformClick()
                   Else
                       ' The second opening still shows the folder and the two selections from the
                       ' first, so the viewer keeps its state between clicks.
                       Assert.Equal(strIn, viewer.strPath)
                       Assert.Equal(2, viewer.lstFiles.SelectedItems.Count)
                       viewer.btnCancel.PerformClick()
                   End If
               End Sub)
        ' The expected order puts the empty-selection refusal before the mixed-selection refusal.
        Assert.Equal({"Please select the folders or files to import", "Please select either folders or files, not both"}, UI.Messages)
    End Sub
End Class
