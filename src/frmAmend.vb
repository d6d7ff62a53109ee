' Lets the user maintain a list of file extensions, each paired with an application code and a
' document class, kept in the registry as one string: rows separated by "|", fields by ",". The
' constructor builds three list columns and then loads rows, using the per-user value first and
' the machine-wide value when that is empty. The add, edit and delete menus change only the list
' view. OK writes every row back to the per-user value, while Cancel closes without saving.
Option Compare Text
Public Class frmAmend
    Public dlgImport As frmImport
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetControls()
        ' LoadData runs here, before any caller can assign dlgImport, so its dlgImport branches
        ' see Nothing.
        LoadData()
    End Sub

    Private Sub SetControls()
        Dim chExt As New ColumnHeader
        lvApps.Columns.Add(chExt)
        lvApps.Columns(0).Text = "Extension"
        ' Widths are 30, 35 and 35 percent of the list's width; a 400-pixel list gives 120, 140
        ' and 140.
        lvApps.Columns(0).Width = (lvApps.Width * 30) / 100
        Dim chApp As New ColumnHeader
        lvApps.Columns.Add(chApp)
        lvApps.Columns(1).Text = "Application"
        lvApps.Columns(1).Width = (lvApps.Width * 35) / 100
        Dim chDocClass As New ColumnHeader
        lvApps.Columns.Add(chDocClass)
        lvApps.Columns(2).Text = "Doc Class"
        lvApps.Columns(2).Width = (lvApps.Width * 35) / 100
        lvApps.GridLines = True
        lvApps.View = View.Details

    End Sub

    Private Sub SaveData()
        Try
            Dim strExtensions As String = ""
            Dim objItem As ListViewItem
            ' Every row built by LoadData or mnuAdd has two subitems, so SubItems(1) and (2)
            ' exist; rows DOC,WORD,LETTER and XLS,EXCEL,(empty) serialize to
            ' "DOC,WORD,LETTER|XLS,EXCEL,".
            For Each objItem In lvApps.Items
                If strExtensions = "" Then
                    strExtensions = objItem.Text & "," & objItem.SubItems(1).Text & "," & objItem.SubItems(2).Text
                Else
                    strExtensions = strExtensions & "|" & objItem.Text & "," & objItem.SubItems(1).Text & "," & objItem.SubItems(2).Text
                End If
            Next
            ' An emptied list saves "", which makes the next load fall back to the machine-wide
            ' value.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "Extensions", strExtensions, Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            ' Errors are only logged; btnOK still closes the form afterwards, so unsaved edits are
            ' lost.
            WriteLog(flog, bolLog, ex.Message)
        End Try

    End Sub

    Private Sub LoadData()
        lvApps.Items.Clear()
        ' A missing key makes GetValue return Nothing, which VB's = treats as equal to "", so that
        ' case also falls back to the machine-wide value.
        Dim strExtensions As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\TorneFen\LandeRen\", "Extensions", "")
        If strExtensions = "" Then strExtensions = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\TorneFen\LandeRen\", "Extensions", "")
        If Not strExtensions = "" Then
            Dim arrExtensions() As String = strExtensions.Split("|")
            For i = 0 To arrExtensions.GetUpperBound(0)
                Dim arrDetails() As String = arrExtensions(i).Split(",")

                Dim lItem As ListViewItem
                lItem = lvApps.Items.Add(arrDetails(0))
                ' An entry with no comma gets an empty application code.
                lItem.SubItems.Add(If(arrDetails.GetUpperBound(0) > 0, arrDetails(1), ""))
                ' Fields past the third are ignored. When called from the constructor, dlgImport
                ' is still Nothing, so an entry of one or two fields gets an empty doc class.
                If arrDetails.GetUpperBound(0) > 1 Then
                    lItem.SubItems.Add(arrDetails(2))
                ElseIf dlgImport Is Nothing Then
                    lItem.SubItems.Add("")
                ElseIf Not dlgImport.txtSubClass.Text = "" Then
                    lItem.SubItems.Add(dlgImport.txtClass.Text & ":" & dlgImport.txtSubClass.Text)
                Else
                    lItem.SubItems.Add(dlgImport.txtClass.Text)
                End If
            Next
        End If
    End Sub


    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        SaveData()
        Me.Close()
    End Sub

    Private Sub mnuAdd_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdd.Click
        Dim strItem As String = InputBox("Enter Extension,Worksite Application Code, Worksite Document Class: e.g. DOC,WORD,LETTER", "Included Extensions")

        ' InStr returns a nonzero position when a comma is present; input without one, including
        ' Cancel's empty string, is ignored. An entry without a doc class gets an empty one.
        If InStr(1, strItem, ",") Then
            Dim strDetails() As String = Split(strItem, ",")
            Dim lItem As ListViewItem
            lItem = lvApps.Items.Add(strDetails(0))
            ' Index 1 exists because the input held a comma; fields past the third are dropped.
            lItem.SubItems.Add(strDetails(1))
            lItem.SubItems.Add(If(UBound(strDetails) > 1, strDetails(2), ""))
        End If

    End Sub

    Private Sub mnuEdit_Click(sender As System.Object, e As System.EventArgs) Handles mnuEdit.Click
        If lvApps.SelectedItems.Count >= 1 Then
            Dim lItem As ListViewItem = lvApps.SelectedItems(0)
            ' The selected row is offered back as comma-joined text so the user edits all three
            ' fields at once.
            Dim strItem As String = lvApps.SelectedItems(0).Text & "," & lItem.SubItems(1).Text & "," & lItem.SubItems(2).Text
            strItem = InputBox("Enter Extension,Worksite Application Code, Worksite Document Class: e.g. DOC,WORD,LETTER", "Included Extensions", strItem)
            If InStr(1, strItem, ",") Then
                Dim strDetails() As String = Split(strItem, ",")
                lItem.Text = strDetails(0)
                lItem.SubItems(1).Text = strDetails(1)
                lItem.SubItems(2).Text = If(UBound(strDetails) > 1, strDetails(2), "")
            End If
        End If
    End Sub

    Private Sub mnuDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuDelete.Click
        If lvApps.SelectedItems.Count >= 1 Then
            ' Only the first selected row is confirmed and removed, even if several are selected.
            If MsgBox("Are you sure you want to delete: " & lvApps.SelectedItems(0).Text, vbYesNo, "Delete entry") = vbYes Then
                lvApps.Items.Remove(lvApps.SelectedItems(0))
            End If
        End If
    End Sub

End Class
