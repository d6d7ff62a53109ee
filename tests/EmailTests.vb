Imports Com.Interwoven.WorkSite.iManage

Public Class EmailTests
    Inherits TestBase

    Private Function Mail(ByVal strFrom As String, ByVal strTo As String, ByVal strSubject As String) As String
        ' Builds a two-part MIME message, a plain-text body and one text attachment. The From and
        ' Cc headers carry display names, and the To header is used exactly as passed.
        Return "From: """ & strFrom & """ <sender@example.com>" & vbCrLf & "To: " & strTo & vbCrLf &
               "Cc: ""Carl Copy"" <carl@example.com>" & vbCrLf & "Subject: " & strSubject & vbCrLf &
               "Date: Tue, 01 Dec 2026 10:00:00 +0000" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
               "Content-Type: multipart/mixed; boundary=""XX""" & vbCrLf & vbCrLf &
               "--XX" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf & "Body" & vbCrLf &
               "--XX" & vbCrLf & "Content-Type: text/plain; name=""a.txt""" & vbCrLf &
               "Content-Disposition: attachment; filename=""a.txt""" & vbCrLf & vbCrLf & "attached" & vbCrLf & "--XX--" & vbCrLf
    End Function

    Private Sub ImportMail(ByVal bolMetadata As Boolean)
        ' Maps eml to type MIME in the machine settings, then turns on conversion and sets the
        ' metadata option before OK is clicked.
        SetMachine("Extensions", "eml,MIME")
        Import(IO.Path.Combine(Temp, "Mail"), Sub(frm)
                                                  frm.chkConvertEML.Checked = True
                                                  frm.chkEmailMetadata.Checked = bolMetadata
                                              End Sub)
    End Sub

    <Fact>
    Public Sub EmlIsConvertedNextToItAndItsMetadataFillsTheProfile()
        ' A mail.msg already exists, so the converted message is written as mail_1.msg instead of
        ' replacing it.
        MakeFiles("Mail/mail.eml", Mail("Ann Sender", """Bob Reader"" <bob@example.com>", "Quarterly report"), "Mail/mail.msg", "taken")
        ImportMail(True)
        Assert.True(IO.File.Exists(IO.Path.Combine(Temp, "Mail", "mail_1.msg")))
        Dim iDoc As IManDocument = Docs(Folder("Mail")).Values.Single()
        ' With metadata on, the subject becomes the description, the sender name goes to Custom13,
        ' To and Cc go to Custom14 and Custom15, and the Date header goes to Custom21 in local
        ' time.
        Assert.Equal("Quarterly report", iDoc.Description)
        Assert.Equal("MIME", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileType))
        Assert.Equal("Ann Sender", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom13))
        Assert.Contains("Bob Reader", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom14))
        Assert.Contains("Carl Copy", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom15))
        Assert.Equal(New DateTime(2026, 12, 1, 10, 0, 0, DateTimeKind.Utc).ToLocalTime(), CDate(iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom21)))
        ' The attachment survives conversion, so the filed document reports attachments.
        Assert.True(iDoc.HasAttachments)
    End Sub

    <Fact>
    Public Sub WithoutMetadataTheMsgIsFiledUnderTheFileName()
        MakeFiles("Mail/mail.eml", Mail("Ann Sender", "bob@example.com", "Quarterly report"))
        ImportMail(False)
        Assert.True(IO.File.Exists(IO.Path.Combine(Temp, "Mail", "mail.msg")))
        Dim iDoc As IManDocument = Docs(Folder("Mail")).Values.Single()
        ' Without metadata, the description is the file name without its extension, and the sender
        ' field stays empty.
        Assert.Equal("mail", iDoc.Description)
        Assert.Equal("", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom13))
    End Sub

    <Fact>
    Public Sub UnicodeIsReducedToAsciiWhenNotAllowedAndLongFieldsAreCut()
        ' Set directly on the global, not through the DMS configuration.
        AllowUnicodeData = False
        ' Twelve addresses joined by ", " come to 253 characters, well past the limit for the To
        ' field.
        Dim strTo As String = String.Join(", ", Enumerable.Range(1, 12).Select(Function(i) "reader" & i & "@example.com"))
        MakeFiles("Mail/mail.eml", Mail("Zoë Sender", strTo, "Café " & New String("x"c, 300)))
        ImportMail(True)
        Dim iDoc As IManDocument = Docs(Folder("Mail")).Values.Single()
        ' Non-ASCII letters become '?' and the subject is cut to 254 characters: the 5 characters
        ' of "Caf? " plus 249 x's.
        Assert.Equal("Caf? " & New String("x"c, 249), iDoc.Description)
        Assert.Equal("Zo? Sender", iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom13))
        ' The To field is cut to exactly 96 characters.
        Assert.Equal(96, iDoc.GetAttributeValueByID(imProfileAttributeID.imProfileCustom14).Length)
    End Sub
End Class
