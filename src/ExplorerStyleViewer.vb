Option Compare Text
''' <summary>
''' The advanced viewer: a folder tree and the chosen folder's subfolders and files, from which the
''' user picks either folders or files to import. frmImport reads strMessage, strPath and lstFiles.
''' </summary>
Public Class ExplorerStyleViewer
    Public strMessage As String = ""
    Public strPath As String = ""

    ''' <summary>
    ''' Fills the tree with the file system's roots, sets up the list's columns and the View menu.
    ''' </summary>
    Public Sub SetControls()
        Dim vItem As MenuItemView
        Dim strViews() As String = {"Large Icons", "Small Icons", "List", "Details"}
        Dim vViews() As View = {View.LargeIcon, View.SmallIcon, View.List, View.Details}
        For Each strRoot As String In IO.Directory.GetLogicalDrives()
            AddFolderNode(tvFolders.Nodes, strRoot, strRoot)
        Next
        lstFiles.Columns.Add("Name", 250)
        lstFiles.Columns.Add("Type", 120)
        lstFiles.View = View.Details
        For i As Integer = 0 To UBound(vViews)
            vItem = New MenuItemView
            vItem.View = vViews(i)
            vItem.Text = strViews(i)
            AddHandler vItem.Click, AddressOf mnuViewItem_Click
            mnuView.DropDownItems.Add(vItem)
        Next
    End Sub

    ''' <summary>
    ''' A folder node carries its path in Tag, and a placeholder child until it is first expanded.
    ''' </summary>
    Private Sub AddFolderNode(ByVal nodes As TreeNodeCollection, ByVal strName As String, ByVal strFolder As String)
        Dim node As TreeNode = nodes.Add(strName)
        node.Tag = strFolder
        node.Nodes.Add("")
    End Sub

    Private Sub tvFolders_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles tvFolders.BeforeExpand
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing Then
            e.Node.Nodes.Clear()
            Try
                For Each strFolder As String In IO.Directory.GetDirectories(e.Node.Tag)
                    AddFolderNode(e.Node.Nodes, IO.Path.GetFileName(strFolder), strFolder)
                Next
            Catch ex As Exception
                WriteLog(flog, bolLog, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists the chosen folder's subfolders, then its files, by name; Tag tells a folder from a file.
    ''' </summary>
    Private Sub tvFolders_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvFolders.AfterSelect
        Dim lItem As ListViewItem
        strPath = e.Node.Tag
        lstFiles.Items.Clear()
        Try
            For Each strFolder As String In IO.Directory.GetDirectories(strPath)
                lItem = lstFiles.Items.Add(IO.Path.GetFileName(strFolder))
                lItem.SubItems.Add("File Folder")
                lItem.Tag = "Folder"
            Next
            For Each strFile As String In IO.Directory.GetFiles(strPath)
                lItem = lstFiles.Items.Add(IO.Path.GetFileName(strFile))
                lItem.SubItems.Add("File")
                lItem.Tag = "File"
            Next
        Catch ex As Exception
            WriteLog(flog, bolLog, ex.Message)
        End Try
    End Sub

    Private Sub mnuViewItem_Click(sender As Object, e As EventArgs)
        lstFiles.View = CType(sender, MenuItemView).View
    End Sub

    ''' <summary>
    ''' The selection must be all folders or all files; otherwise the user is told and the viewer stays.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim lngFolders As Long = 0
        For Each lItem As ListViewItem In lstFiles.SelectedItems
            If lItem.Tag = "Folder" Then lngFolders += 1
        Next
        If lstFiles.SelectedItems.Count = 0 Then
            MsgBox("Please select the folders or files to import")
        ElseIf lngFolders = lstFiles.SelectedItems.Count Then
            strMessage = "<Advanced Selection - Directories>"
            Me.Close()
        ElseIf lngFolders = 0 Then
            strMessage = "<Advanced Selection - Files>"
            Me.Close()
        Else
            MsgBox("Please select either folders or files, not both")
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        strMessage = ""
        Me.Close()
    End Sub
End Class
