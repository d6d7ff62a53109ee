' Stand-in for Redemption, an Outlook MAPI library that can't be had here: the members frmImport
' calls, with the work handed on to MsgKit (an .eml written as a .msg) and MsgReader (a .msg read).

Namespace Redemption

    Public Class RDOSession
        ''' <summary>A mail for the .msg file at that path; with create True it is written by Save.</summary>
        Public Function GetMessageFromMsgFile(ByVal strMsgPath As String, ByVal bolCreate As Boolean) As RDOMail
            Return New RDOMail With {.mMsgPath = strMsgPath}
        End Function
    End Class

    Public Class RDOMail
        Implements IDisposable
        Friend mMsgPath As String
        Private mEmlPath As String

        ''' <summary>Takes the mail from a file; 1024 is the RFC 822 (.eml) format, the only one the callers use.</summary>
        Public Sub Import(ByVal strPath As String, ByVal iType As Integer)
            mEmlPath = strPath
        End Sub

        Public Sub Save()
            MsgKit.Converter.ConvertEmlToMsg(mEmlPath, mMsgPath)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class MAPIUtils
        ''' <summary>The mail in a .msg file, read whole, so nothing stays open on the file.</summary>
        Public Function GetItemFromMsgFile(ByVal strMsgPath As String, ByVal bolUnicode As Boolean) As MessageItem
            Using msg As New MsgReader.Outlook.Storage.Message(strMsgPath, IO.FileAccess.Read)
                GetItemFromMsgFile = New MessageItem With {
                    .mPath = strMsgPath,
                    .Subject = msg.Subject,
                    .SenderName = If(msg.Sender Is Nothing, "", msg.Sender.DisplayName),
                    .To = msg.GetEmailRecipients(MsgReader.Outlook.RecipientType.To, False, False),
                    .CC = msg.GetEmailRecipients(MsgReader.Outlook.RecipientType.Cc, False, False),
                    .Attachments = New List(Of Object)(msg.Attachments)}
                If msg.SentOn.HasValue Then GetItemFromMsgFile.SentOn = msg.SentOn.Value.LocalDateTime
                If msg.ReceivedOn.HasValue Then GetItemFromMsgFile.ReceivedTime = msg.ReceivedOn.Value.LocalDateTime
            End Using
        End Function

        ''' <summary>Nothing is held between calls, so there is nothing to release.</summary>
        Public Sub Cleanup()
        End Sub
    End Class

    Public Class MessageItem
        Friend mPath As String
        Public Subject As String
        Public SenderName As String
        Public [To] As String
        Public CC As String
        ''' <summary>Dates are Nothing when the mail has none.</summary>
        Public SentOn As Object
        Public ReceivedTime As Object
        Public Attachments As List(Of Object)

        ''' <summary>Deletes the mail: its .msg file.</summary>
        Public Sub Delete()
            IO.File.Delete(mPath)
        End Sub
    End Class
End Namespace
