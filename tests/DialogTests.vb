Imports Com.Interwoven.WorkSite.iManage

''' <summary>The application list editor, the lookups, and stopping or cancelling a run.</summary>
Public Class DialogTests
    Inherits TestBase

    ''' <summary>Types the text into an input box and clicks its OK.</summary>
    Private Shared Sub Enter(ByVal dlg As Form, ByVal strText As String)
        ' An input box is expected to hold exactly one text box, since Single throws otherwise,
        ' and the error fails the test through the harness.
        dlg.Controls.OfType(Of TextBox).Single().Text = strText
        dlg.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    <Fact>
    Public Sub ApplicationListIsLoadedAmendedSavedAndUsedByTheNextImport()
        ' The user list has doc and rtf while the machine list has pdf. The editor loads only doc
        ' and rtf, so a user value is used in place of the machine value.
        SetUser("Extensions", "doc,WORD,DOC|rtf,WORD,DOC")
        SetMachine("Extensions", "pdf,ACROBAT,DOC")
        Dim loaded As String() = Nothing
        ' Two input boxes open in order, the first from Add and the second from Edit, and the
        ' queue answers them in that order.
        Dim inputs As New Queue(Of String)({"txt,ACROBAT,CORR:LETTER", "rtf,MIME,DOC"})
        UI.Run(Sub()
                   Dim frm As New frmImport
                   frm.Show()
                   ' The editor opens modally from the import dialog. The input boxes and the
                   ' delete confirmation it opens are answered while the callback below is still
                   ' running.
                   frm.btnAmendAppMapping.PerformClick()
                   frm.Close()
               End Sub,
               Sub(dlg)
                   If TypeOf dlg Is frmAmend Then
                       Dim amend As frmAmend = dlg
                       loaded = amend.lvApps.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                       amend.mnuAdd.PerformClick()
                       ' Item 1 is rtf, which the Edit input turns into "rtf,MIME,DOC".
                       amend.lvApps.Items(1).Selected = True
                       amend.mnuEdit.PerformClick()
                       ' Clearing the selection first leaves only doc selected, so only doc is
                       ' deleted after the harness answers the confirmation with OK or Yes.
                       amend.lvApps.SelectedItems.Clear()
                       amend.lvApps.Items(0).Selected = True
                       amend.mnuDelete.PerformClick()
                       amend.btnOK.PerformClick()
                   Else
                       Enter(dlg, inputs.Dequeue())
                   End If
               End Sub)
        Assert.Equal({"doc", "rtf"}, loaded)
        Assert.Equal({"Are you sure you want to delete: doc"}, UI.Messages)
        ' After the add and the delete, the list is rtf then txt. It is saved to the current
        ' user's hive with entries joined by "|".
        Assert.Equal("rtf,MIME,DOC|txt,ACROBAT,CORR:LETTER", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & Settings, "Extensions", ""))

        ' The next import reads the saved list, so a.txt gets type ACROBAT, and "CORR:LETTER"
        ' gives class CORR with subclass LETTER.
        MakeFiles("In/a.txt", "a")
        Import(IO.Path.Combine(Temp, "In"))
        Dim iDoc As IManDocument = Docs(Folder("In"))("a")
        Assert.Equal("ACROBAT", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileType))
        Assert.Equal("LETTER", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileSubClass))
    End Sub

    <Fact>
    Public Sub ApplicationListEntriesMayLackFields()
        ' "doc" has no type or class. Saving writes every entry with three fields, so its missing
        ' fields come out empty, as "doc,,".
        SetUser("Extensions", "doc|rtf,WORD,DOC")
        Dim inputs As New Queue(Of String)({"txt,ACROBAT", "rtf,MIME"})
        UI.Run(Sub()
                   Dim amend As New frmAmend
                   amend.Show()
                   amend.mnuAdd.PerformClick()
                   amend.lvApps.Items(1).Selected = True
                   amend.mnuEdit.PerformClick()
                   amend.btnOK.PerformClick()
               End Sub, Sub(dlg) Enter(dlg, inputs.Dequeue()))
        Assert.Equal("doc,,|rtf,MIME,|txt,ACROBAT,", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & Settings, "Extensions", ""))
    End Sub

    <Fact>
    Public Sub LookupsFillTheirBoxesAndSubClassNeedsAClass()
        Dim lists As New List(Of String)
        Dim picked As String() = Nothing
        UI.Run(Sub()
                   Dim frm As New frmImport
                   frm.Show()
                   ' With the class box empty, the first subclass lookup shows a message instead
                   ' of a list, which is why only three lists are recorded.
                   frm.txtClass.Text = ""
                   frm.btnLookupSubClass.PerformClick()
                   frm.btnLookupClass.PerformClick()
                   frm.btnLookupSubClass.PerformClick()
                   frm.btnLookupAuthor.PerformClick()
                   picked = {frm.txtClass.Text, frm.txtSubClass.Text, frm.txtAuthor.Text}
                   frm.Close()
               End Sub,
               Sub(dlg)
                   ' Each lookup dialog has one list box and one button. The callback records the
                   ' list and picks its last item, so CORR is chosen from "DOC,CORR", then LETTER,
                   ' then the second of the two users.
                   Dim lst As ListBox = dlg.Controls.OfType(Of ListBox).Single()
                   lists.Add(String.Join(",", lst.Items.Cast(Of String)))
                   lst.SelectedIndex = lst.Items.Count - 1
                   dlg.Controls.OfType(Of Button).Single().PerformClick()
               End Sub)
        Assert.Equal({"Please select a Document Class before selecting a Sub Class"}, UI.Messages)
        Assert.Equal({"DOC,CORR", "LETTER", "JSMITH,MJONES"}, lists)
        Assert.Equal({"CORR", "LETTER", "MJONES"}, picked)
    End Sub

    ''' <summary>Clicks the button once two files are imported, as the count on the dialog shows it.</summary>
    Private Shared Sub ClickAfterTwo(ByVal frm As frmImport, ByVal btn As Button)
        ' The count label changes as each file is counted, so the click lands in the middle of the
        ' run, once the global count reaches 2 and while the dialog is still shown.
        AddHandler frm.lblTotalFileCount.TextChanged, Sub()
                                                          If lngTotalFileCount = 2 And frm.Visible Then btn.PerformClick()
                                                      End Sub
    End Sub

    <Fact>
    Public Sub StopOrCancelDuringARunEndsIt()
        SetMachine("Extensions", "txt,WORD")
        ' Five files go in each folder, so stopping after the second one leaves three files that
        ' were not imported.
        For i As Integer = 1 To 5
            MakeFiles("A/f" & i & ".txt", "x", "B/f" & i & ".txt", "x")
        Next
        ' Clicking OK again while a run is going stops it, and only two documents are filed.
        Import(IO.Path.Combine(Temp, "A"), Sub(frm) ClickAfterTwo(frm, frm.btnOK))
        Assert.Equal(2, Docs(Folder("A")).Count)

        Dim bolHidden As Boolean
        Import(IO.Path.Combine(Temp, "B"), Sub(frm)
                                               ClickAfterTwo(frm, frm.btnCancel)
                                               ' Handlers are added after Show, so bolHidden
                                               ' becomes True only if the dialog is later hidden at
                                               ' a moment when no message box has yet been seen.
                                               AddHandler frm.VisibleChanged, Sub() bolHidden = bolHidden Or UI.Messages.Count = 0
                                           End Sub)
        Assert.True(bolHidden)
        Assert.Equal(2, Docs(Folder("B")).Count)
    End Sub
End Class
