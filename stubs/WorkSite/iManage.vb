Option Compare Text
' Stand-in for the WorkSite server's object model (Com.Interwoven.WorkSite.iManage). It is not the
' server: it holds one DMS in one XML file (see ../sample-dms.xml), answers every call from that
' file's content and writes the file back when the caller updates, checks in or adds a folder.
' Only the members that SolnoTra and the stand-in host call are here.

Namespace Com.Interwoven.WorkSite.iManage

    Public Enum imObjectType
        imTypeWorkspace = 1
        imTypeTab = 2
        imTypeDocumentFolder = 3
        imTypeFolderShortcut = 4
    End Enum

    Public Enum imFoldersOp
        imAddFoldersOp = 1
    End Enum

    Public Enum imContentsOp
        imAddContentsOp = 1
    End Enum

    Public Enum imDatabaseOperation
        imDatabaseCreatePublicFolder = 1
    End Enum

    Public Enum imRoleAttributeID
        imRoleFolderCreatePublicFolder = 1
    End Enum

    Public Enum imSearchAttributeType
        imSearchExactMatch = 1
        imSearchBoth = 2
    End Enum

    Public Enum imCheckinOptions
        imDontKeepCheckedOut = 1
    End Enum

    Public Enum imHistEvent
        imHistoryNew = 1
    End Enum

    ''' <summary>
    ''' Profile fields. Class is 8 and CustomN is 24 + N: the code reads workspace fields 25 to 36 by
    ''' number and writes them to Custom1 to Custom12.
    ''' </summary>
    Public Enum imProfileAttributeID
        imProfileDescription = 1
        imProfileAuthor = 2
        imProfileOperator = 3
        imProfileType = 4
        imProfileContainerID = 5
        imProfileClass = 8
        imProfileSubClass = 9
        imProfileCustom1 = 25
        imProfileCustom2
        imProfileCustom3
        imProfileCustom4
        imProfileCustom5
        imProfileCustom6
        imProfileCustom7
        imProfileCustom8
        imProfileCustom9
        imProfileCustom10
        imProfileCustom11
        imProfileCustom12
        imProfileCustom13
        imProfileCustom14
        imProfileCustom15
        imProfileCustom21 = 45
        imProfileCustom22 = 46
        imProfileCustom29 = 53
        imProfileCustom30 = 54
    End Enum

    ''' <summary>
    ''' The DMS: the XML file itself. Its root holds the session user and the configuration data, then
    ''' one Database with its users, classes, types and folder tree.
    ''' </summary>
    Public Class IManDMS
        Inherits XmlDocument
        Private mPath As String

        Public Shared Function Open(ByVal strPath As String) As IManDMS
            Open = New IManDMS With {.mPath = strPath}
            Open.Load(strPath)
        End Function

        Public Overloads Sub Save()
            Save(mPath)
        End Sub

        ''' <summary>The first folder, workspace or tab of that name, as the client shows it.</summary>
        Public Function GetFolder(ByVal strName As String) As IManFolder
            For Each el As XmlElement In SelectNodes("//*[@id]")
                If el.GetAttribute("name") = strName Then Return IManFolder.Wrap(el)
            Next
            Return Nothing
        End Function

        Friend Function GetFolderByID(ByVal strID As String) As IManFolder
            Return IManFolder.Wrap(SelectSingleNode("//*[@id='" & strID & "']"))
        End Function

        Public Function CreateProfileSearchParameters() As IManProfileSearchParameters
            Return New IManProfileSearchParameters
        End Function

        ''' <summary>One more than the highest value of the attribute anywhere in the file.</summary>
        Friend Function NextValue(ByVal strAttribute As String) As Integer
            For Each el As XmlElement In SelectNodes("//*[@" & strAttribute & "]")
                NextValue = Math.Max(NextValue, CInt(el.GetAttribute(strAttribute)))
            Next
            NextValue += 1
        End Function
    End Class

    ''' <summary>One element of the DMS file.</summary>
    Public Class IManObject
        Friend E As XmlElement

        Friend Property A(ByVal strName As String) As String
            Get
                Return E.GetAttribute(strName)
            End Get
            Set(ByVal value As String)
                E.SetAttribute(strName, value)
            End Set
        End Property

        Friend ReadOnly Property Store As IManDMS
            Get
                Return E.OwnerDocument
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return A("name")
            End Get
        End Property

        ''' <summary>Adds each child element with this tag whose name fits the pattern ("%" for any).</summary>
        Friend Function Fill(Of T As {IManObject, New}, L As IManList(Of T))(ByVal list As L, ByVal strTag As String, ByVal strPattern As String) As L
            For Each el As XmlElement In E.SelectNodes(strTag)
                ' Each search passes its name or pattern here unchanged and its match-type
                ' argument is dropped, so even an exact-match search goes through Like, where ?, #
                ' and [ in a name act as wildcards; WorkSite's exact match compares the name as
                ' written.
                If el.GetAttribute("name") Like strPattern.Replace("%", "*") Then list.Add(New T With {.E = el})
            Next
            Return list
        End Function
    End Class

    Public Class IManList(Of T As IManObject)
        Inherits List(Of T)

        Public Function ItemByName(ByVal strName As String) As T
            Return Find(Function(x) x.Name = strName)
        End Function

        Public Function ItemByIndex(ByVal i As Integer) As T
            Return Me(i - 1)
        End Function
    End Class

    ''' <summary>The child elements of one tag under an owner, each a name with one value.</summary>
    Public Class IManPairs(Of T As {IManObject, New})
        Inherits IManList(Of T)
        Private ReadOnly mOwner As XmlElement
        Private ReadOnly mTag As String
        Private ReadOnly mValue As String

        Friend Sub New(ByVal owner As XmlElement, ByVal strTag As String, ByVal strValue As String)
            mOwner = owner
            mTag = strTag
            mValue = strValue
            For Each el As XmlElement In owner.SelectNodes(strTag)
                MyBase.Add(New T With {.E = el})
            Next
        End Sub

        Public Shadows Sub Clear()
            For Each item As T In Me
                mOwner.RemoveChild(item.E)
            Next
            MyBase.Clear()
        End Sub

        Public Overloads Sub Add(ByVal strName As String, ByVal value As Object)
            Dim el As XmlElement = mOwner.AppendChild(mOwner.OwnerDocument.CreateElement(mTag))
            el.SetAttribute("name", strName)
            el.SetAttribute(mValue, CStr(value))
            MyBase.Add(New T With {.E = el})
        End Sub
    End Class

    Public Class IManAdditionalProperty
        Inherits IManObject
        Public ReadOnly Property Value As String
            Get
                Return A("value")
            End Get
        End Property
    End Class

    Public Class IManConfigurationItem
        Inherits IManAdditionalProperty
    End Class

    Public Class IManSession
        Inherits IManObject

        Public ReadOnly Property UserID As String
            Get
                Return A("user")
            End Get
        End Property

        Public ReadOnly Property DMS As IManDMS
            Get
                Return Store
            End Get
        End Property

        Public ReadOnly Property ConfigurationData As IManPairs(Of IManConfigurationItem)
            Get
                Return New IManPairs(Of IManConfigurationItem)(E, "Config", "value")
            End Get
        End Property
    End Class

    Public Class IManRole
        Inherits IManObject
        Public Function GetRoleValueByID(ByVal id As imRoleAttributeID) As Boolean
            Return A("createPublicFolder") = "Y"
        End Function
    End Class

    Public Class IManUser
        Inherits IManObject
        Public ReadOnly Property Role As IManRole
            Get
                Return New IManRole With {.E = E}
            End Get
        End Property
    End Class

    Public Class IManGroup
        Inherits IManObject
    End Class

    Public Class IManUsers
        Inherits IManList(Of IManUser)
    End Class

    Public Class IManDocumentType
        Inherits IManObject
    End Class

    Public Class IManDocumentTypes
        Inherits IManList(Of IManDocumentType)
    End Class

    Public Class IManDocumentClass
        Inherits IManObject

        Public ReadOnly Property SubClassRequired As Boolean
            Get
                Return A("subClassRequired") = "Y"
            End Get
        End Property

        Public Function GetSubClasses(ByVal strPattern As String, ByVal how As imSearchAttributeType, ByVal bolEnabled As Boolean) As IManDocumentClasses
            Return Fill(Of IManDocumentClass, IManDocumentClasses)(New IManDocumentClasses, "SubClass", strPattern)
        End Function
    End Class

    Public Class IManDocumentClasses
        Inherits IManList(Of IManDocumentClass)
    End Class

    Public Class IManProfileSearchParameters
        Inherits Dictionary(Of imProfileAttributeID, Object)
    End Class

    Public Class IManDatabase
        Inherits IManObject

        Public ReadOnly Property Session As IManSession
            Get
                Return New IManSession With {.E = Store.DocumentElement}
            End Get
        End Property

        Public Function CreateDocument() As IManDocument
            Return New IManDocument3 With {.E = Store.CreateElement("Document")}
        End Function

        Public Function SearchUsers(ByVal strName As String, ByVal how As imSearchAttributeType, ByVal bolEnabled As Boolean) As IManUsers
            Return Fill(Of IManUser, IManUsers)(New IManUsers, "User", strName)
        End Function

        Public Function SearchDocumentClasses(ByVal strName As String, ByVal how As imSearchAttributeType, ByVal bolEnabled As Boolean) As IManDocumentClasses
            Return Fill(Of IManDocumentClass, IManDocumentClasses)(New IManDocumentClasses, "Class", strName)
        End Function

        Public Function SearchDocumentTypes(ByVal strName As String, ByVal how As imSearchAttributeType, ByVal bolEnabled As Boolean) As IManDocumentTypes
            Return Fill(Of IManDocumentType, IManDocumentTypes)(New IManDocumentTypes, "Type", strName)
        End Function

        Public Function GetUser(ByVal strUserID As String) As IManUser
            Return SearchUsers(strUserID, imSearchAttributeType.imSearchExactMatch, True).ItemByName(strUserID)
        End Function

        Public Function IsOperationAllowed(ByVal op As imDatabaseOperation) As Boolean
            Return A("createPublicFolder") = "Y"
        End Function

        ''' <summary>Documents whose fields equal every parameter; the container is the folder filed in.</summary>
        Public Function SearchDocuments(ByVal parameters As IManProfileSearchParameters, ByVal bolFullText As Boolean) As IManDocuments
            SearchDocuments = New IManDocuments
            For Each el As XmlElement In E.SelectNodes(".//Document")
                Dim iDoc As New IManDocument With {.E = el}
                If parameters.All(Function(p) CStr(p.Value) = If(p.Key = imProfileAttributeID.imProfileContainerID, CType(el.ParentNode, XmlElement).GetAttribute("id"), iDoc.GetAttributeValueByID(p.Key))) Then
                    SearchDocuments.Add(iDoc)
                End If
            Next
        End Function
    End Class

    Public Class IManObjectType
        Public ObjectType As imObjectType
    End Class

    Public Class IManCheckinResult
        Public Succeeded As Boolean
        Public ErrorMessage As String
    End Class

    ''' <summary>Group or user rights and default visibility of a folder or document.</summary>
    Public Class IManSecurity
        Inherits IManObject

        Public Property Inherited As Boolean
            Get
                Return A("inherited") = "Y"
            End Get
            Set(ByVal value As Boolean)
                A("inherited") = If(value, "Y", "N")
            End Set
        End Property

        Public Property DefaultVisibility As String
            Get
                Return A("visibility")
            End Get
            Set(ByVal value As String)
                A("visibility") = value
            End Set
        End Property

        Public ReadOnly Property GroupACLs As IManPairs(Of IManGroupACL)
            Get
                Return New IManPairs(Of IManGroupACL)(E, "GroupRight", "right")
            End Get
        End Property

        Public ReadOnly Property UserACLs As IManPairs(Of IManUserACL)
            Get
                Return New IManPairs(Of IManUserACL)(E, "UserRight", "right")
            End Get
        End Property
    End Class

    Public Class IManGroupACL
        Inherits IManObject

        Public ReadOnly Property Group As IManGroup
            Get
                Return New IManGroup With {.E = E}
            End Get
        End Property

        Public ReadOnly Property Right As String
            Get
                Return A("right")
            End Get
        End Property
    End Class

    Public Class IManUserACL
        Inherits IManGroupACL

        Public ReadOnly Property User As IManUser
            Get
                Return New IManUser With {.E = E}
            End Get
        End Property
    End Class

    ''' <summary>A document or folder: it has rights and profile fields, and Update saves what was set on it.</summary>
    Public Class IManSecuredObject
        Inherits IManObject

        Public ReadOnly Property Security As IManSecurity
            Get
                Return New IManSecurity With {.E = E}
            End Get
        End Property

        Public Sub Update()
            Store.Save()
        End Sub

        Public Function GetAttributeValueByID(ByVal id As imProfileAttributeID) As String
            Return A("a" & CInt(id))
        End Function
    End Class

    Public Class IManDocument
        Inherits IManSecuredObject

        Public ReadOnly Property Number As Integer
            Get
                Return Val(A("number"))
            End Get
        End Property

        Public Property Description As String
            Get
                Return GetAttributeValueByID(imProfileAttributeID.imProfileDescription)
            End Get
            Set(ByVal value As String)
                SetAttributeByID(imProfileAttributeID.imProfileDescription, value)
            End Set
        End Property

        Public Sub SetAttributeByID(ByVal id As imProfileAttributeID, ByVal value As Object)
            A("a" & CInt(id)) = CStr(value)
        End Sub

        Public Property HasAttachments As Boolean
            Get
                Return A("attachments") = "Y"
            End Get
            Set(ByVal value As Boolean)
                A("attachments") = If(value, "Y", "N")
            End Set
        End Property

    End Class

    Public Class IManDocuments
        Inherits IManList(Of IManDocument)
    End Class

    Public Class IManDocument3
        Inherits IManDocument

        ''' <summary>Files the profile as a new numbered document holding the file's content.</summary>
        Public Function CheckInExToFolderAsNewDocumentWithResults(ByVal strPath As String, ByVal options As imCheckinOptions,
                                                                  ByVal iFolder As IManDocumentFolder, ByVal histEvent As imHistEvent,
                                                                  ByVal strApplication As String, ByVal strComment As String,
                                                                  ByVal strLocation As String) As IManCheckinResult
            CheckInExToFolderAsNewDocumentWithResults = New IManCheckinResult
            Try
                A("content") = Convert.ToBase64String(IO.File.ReadAllBytes(strPath))
                A("number") = Store.NextValue("number")
                iFolder.E.AppendChild(E)
                Store.Save()
                CheckInExToFolderAsNewDocumentWithResults.Succeeded = True
            Catch ex As Exception
                CheckInExToFolderAsNewDocumentWithResults.ErrorMessage = ex.Message
            End Try
        End Function
    End Class

    ''' <summary>
    ''' A workspace, tab, document folder or folder shortcut: its element is named after its type
    ''' (Workspace, Tab, DocumentFolder, FolderShortcut).
    ''' </summary>
    Public Class IManFolder
        Inherits IManSecuredObject

        Friend Shared Function Wrap(ByVal el As XmlElement) As IManFolder
            Select Case el.Name
                Case "Workspace"
                    Wrap = New IManWorkspace
                Case "DocumentFolder"
                    Wrap = New IManDocumentFolder
                Case "FolderShortcut"
                    Wrap = New IManFolderShortcut
                Case Else
                    Wrap = New IManFolder
            End Select
            Wrap.E = el
        End Function

        Public ReadOnly Property ObjectType As IManObjectType
            Get
                Return New IManObjectType With {.ObjectType = [Enum].Parse(GetType(imObjectType), "imType" & E.Name)}
            End Get
        End Property

        Public ReadOnly Property Database As IManDatabase
            Get
                Return New IManDatabase With {.E = E.SelectSingleNode("ancestor::Database")}
            End Get
        End Property

        Public ReadOnly Property IsRootLevelFolder As Boolean
            Get
                Return E.ParentNode.Name = "Database"
            End Get
        End Property

        Public ReadOnly Property Parent As IManFolder
            Get
                Return If(IsRootLevelFolder, Nothing, Wrap(E.ParentNode))
            End Get
        End Property

        Public ReadOnly Property FolderID As Integer
            Get
                Return CInt(A("id"))
            End Get
        End Property

        Public ReadOnly Property Workspace As IManWorkspace
            Get
                Return Wrap(E.SelectSingleNode("ancestor-or-self::Workspace"))
            End Get
        End Property

        Public ReadOnly Property SubFolders As IManDocumentFolders
            Get
                SubFolders = New IManDocumentFolders With {.E = E}
                For Each el As XmlElement In E.SelectNodes("*[@id]")
                    SubFolders.Add(Wrap(el))
                Next
            End Get
        End Property

        Public ReadOnly Property Contents As IManContents
            Get
                Return New IManContents With {.E = E}
            End Get
        End Property

        Public ReadOnly Property AdditionalProperties As IManPairs(Of IManAdditionalProperty)
            Get
                Return New IManPairs(Of IManAdditionalProperty)(E, "Property", "value")
            End Get
        End Property
    End Class

    Public Class IManDocumentFolder
        Inherits IManFolder
    End Class

    Public Class IManWorkspace
        Inherits IManFolder
    End Class

    Public Class IManFolderShortcut
        Inherits IManFolder

        Public Function Resolve() As IManFolder
            Return Store.GetFolderByID(A("target"))
        End Function
    End Class

    Public Class IManContents
        Inherits IManObject

        Public Function IsOperationAllowed(ByVal op As imContentsOp) As Boolean
            Return A("addContents") = "Y"
        End Function
    End Class

    ''' <summary>The sub folders of one folder, and where new ones are added.</summary>
    Public Class IManDocumentFolders
        Inherits IManList(Of IManFolder)
        Friend E As XmlElement

        Public Function IsOperationAllowed(ByVal op As imFoldersOp) As Boolean
            Return E.GetAttribute("addFolders") = "Y"
        End Function

        ''' <summary>A new folder that takes its parent's visibility and rights.</summary>
        Public Function AddNewDocumentFolderInheriting(ByVal strName As String, ByVal strDescription As String) As IManDocumentFolder
            Dim iFolder As IManFolder = NewFolder(strName, strDescription, True, E.GetAttribute("visibility"))
            For Each el As XmlElement In E.SelectNodes("GroupRight|UserRight")
                iFolder.E.AppendChild(el.Clone())
            Next
            iFolder.Store.Save()
            Return iFolder
        End Function

        ''' <summary>A new private folder: only the session user has rights to it.</summary>
        Public Function AddNewDocumentFolder(ByVal strName As String, ByVal strDescription As String) As IManDocumentFolder
            Dim iFolder As IManFolder = NewFolder(strName, strDescription, False, "Private")
            iFolder.Security.UserACLs.Add(iFolder.Store.DocumentElement.GetAttribute("user"), "All")
            iFolder.Store.Save()
            Return iFolder
        End Function

        Private Function NewFolder(ByVal strName As String, ByVal strDescription As String, ByVal bolInherited As Boolean, ByVal strVisibility As String) As IManFolder
            Dim dms As IManDMS = E.OwnerDocument
            NewFolder = IManFolder.Wrap(E.AppendChild(dms.CreateElement("DocumentFolder")))
            NewFolder.A("id") = dms.NextValue("id")
            NewFolder.A("name") = strName
            NewFolder.A("description") = strDescription
            NewFolder.A("addFolders") = "Y"
            NewFolder.A("addContents") = "Y"
            NewFolder.Security.Inherited = bolInherited
            NewFolder.Security.DefaultVisibility = strVisibility
        End Function
    End Class
End Namespace
