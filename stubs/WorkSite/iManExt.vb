Option Compare Text
Imports Com.Interwoven.WorkSite.iManage
' Stand-in for the WorkSite client's command library (Com.Interwoven.Worksite.iManExt): the command
' interface that menu commands implement, the context the client hands them, and plain pickers for
' the class, sub class and author lookups. Only the members that SolnoTra and the stand-in host call.

Namespace Com.Interwoven.WorkSite.iManExt

    Public Enum CommandStatus
        nrDefaultStatus = 0
        nrActiveCommand = 1
        nrGrayedCommand = 2
    End Enum

    Public Enum CommandType
        nrStandardCommand = 0
    End Enum

    Public Interface ICommands
    End Interface

    Public Class Commands
        Implements ICommands
    End Class

    Public Interface IContextItems
        Sub Add(ByVal strName As String, ByVal value As Object)
        Function Item(ByVal strName As String) As Object
    End Interface

    ''' <summary>Named values; a name added again replaces its value, and an unknown name gives Nothing.</summary>
    Public Class ContextItems
        Implements IContextItems
        Private ReadOnly mItems As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal strName As String, ByVal value As Object) Implements IContextItems.Add
            mItems(strName) = value
        End Sub

        Public Function Item(ByVal strName As String) As Object Implements IContextItems.Item
            Item = Nothing
            mItems.TryGetValue(strName, Item)
        End Function
    End Class

    ''' <summary>A menu command as the client creates, updates and runs it.</summary>
    Public Interface ICommand
        Property Accelerator As Integer
        Property Bitmap As Object
        ReadOnly Property Context As ContextItems
        Sub Execute()
        Property HelpFile As String
        Property HelpID As Integer
        Property HelpText As String
        Sub Initialize(ByVal Context As ContextItems)
        Property MenuText As String
        Property Name As String
        Property Options As Integer
        Property Status As Integer
        Property SubCommands As Commands
        Property Title As String
        Property Type As CommandType
        Sub Update()
    End Interface

    ''' <summary>
    ''' A picker of names from the database in "IManExt.SelectionDlg.Object". OK with a name picked sets
    ''' "IManExt.Refresh" to True and "IManExt.SelectedString" to the name; anything else sets Refresh False.
    ''' </summary>
    Public MustInherit Class LookupCmd
        Protected mContext As ContextItems

        Public Sub Initialize(ByVal Context As ContextItems)
            mContext = Context
        End Sub

        Protected MustOverride Function Choices(ByVal idb As IManDatabase) As IEnumerable(Of IManObject)

        Public Sub Execute()
            Dim dlg As New Form With {.Text = [GetType]().Name, .StartPosition = FormStartPosition.CenterScreen}
            Dim lst As New ListBox With {.Dock = DockStyle.Fill}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            lst.Items.AddRange(Choices(mContext.Item("IManExt.SelectionDlg.Object")).Select(Function(x) x.Name).ToArray())
            dlg.Controls.Add(lst)
            dlg.Controls.Add(btnOK)
            dlg.AcceptButton = btnOK
            Dim bolPicked As Boolean = dlg.ShowDialog() = DialogResult.OK And lst.SelectedItem IsNot Nothing
            mContext.Add("IManExt.Refresh", bolPicked)
            If bolPicked Then mContext.Add("IManExt.SelectedString", lst.SelectedItem)
            dlg.Dispose()
        End Sub
    End Class

    ''' <summary>The database's document classes.</summary>
    Public Class ClassLookupCmd
        Inherits LookupCmd
        Protected Overrides Function Choices(ByVal idb As IManDatabase) As IEnumerable(Of IManObject)
            Return idb.SearchDocumentClasses("%", imSearchAttributeType.imSearchBoth, True)
        End Function
    End Class

    ''' <summary>The sub classes of the class in "IManExt.SelectionDlg.ParentAlias".</summary>
    Public Class SubClassLookupCmd
        Inherits LookupCmd
        Protected Overrides Function Choices(ByVal idb As IManDatabase) As IEnumerable(Of IManObject)
            Dim strParent As String = mContext.Item("IManExt.SelectionDlg.ParentAlias")
            Dim iClass As IManDocumentClass = idb.SearchDocumentClasses(strParent, imSearchAttributeType.imSearchExactMatch, True).ItemByName(strParent)
            Return If(iClass Is Nothing, New IManDocumentClasses, iClass.GetSubClasses("%", imSearchAttributeType.imSearchBoth, True))
        End Function
    End Class

    ''' <summary>The database's users.</summary>
    Public Class AuthorLookupCmd
        Inherits LookupCmd
        Protected Overrides Function Choices(ByVal idb As IManDatabase) As IEnumerable(Of IManObject)
            Return idb.SearchUsers("%", imSearchAttributeType.imSearchBoth, True)
        End Function
    End Class
End Namespace
