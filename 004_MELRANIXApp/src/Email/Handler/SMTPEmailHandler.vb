Imports MELRANIX.App.Email.Handler
Imports DotNetOpenMail
Imports DotNetOpenMail.SmtpAuth
Imports mshtml
Imports Infrastructure.Logging
Imports System.Web
Imports System.io

Namespace Email.Handler

    Public Class SMTPEmailHandler
        Inherits EmailHandler

#Region "Private Constant"

        Private Const imgTag As String = "IMG"
        Private Const bodyTag As String = "BODY"
        Private Const tableTag As String = "TABLE"
        Private Const tdTag As String = "TD"
        Private Const embedTag As String = "EMBED"
        Private Const srcAtt As String = "src"
        Private Const backgroundAtt As String = "background"
        Private Const imageLinkEmailMerge As String = "[@emailAddress]"

#End Region

        Public Sub New()
        End Sub

        Public Sub New(ByVal hostName As String, ByVal portNo As String, ByVal userName As String, ByVal password As String, ByVal charSet As sendCharSet, ByVal encoding As sendMessageEncoding)
            MyBase.New(hostName, portNo, userName, password, charSet, encoding)
        End Sub

        Public Shadows Function SendEmail() As Object
        End Function

        Private Function GetSendListInfo(ByVal listItem As Object) As String()
            Dim valueArray As String() = New String(1) {}
            If Not listItem.GetType.IsArray Then
                '**** Build the info to be sent , split what we sent with '
                valueArray(0) = listItem.ToString
            Else
                valueArray = DirectCast(listItem, String())
            End If

            If valueArray.Length = 1 Then
                ' ReDim Preserve builds a new two-element array, so the array the caller passed in
                ' is not changed.
                ReDim Preserve valueArray(1)
            End If

            If valueArray(1) Is Nothing OrElse valueArray.Length = 1 Then
                valueArray(1) = ""
            End If

            Return valueArray
        End Function

        ' For html format send
        Public Shadows Function SendEmail(ByVal htmlDocument As HTMLDocument) As Boolean
            Dim backgroundSrc As String
            Dim attachIndex As Integer
            Dim attachements As ArrayList

            Dim currentEmailAddress As String

            Dim smtpServer As New DotNetOpenMail.SmtpServer(GetHostName, GetPortNo)
            backgroundSrc = ""
            Dim emailMessage As New DotNetOpenMail.EmailMessage
            emailMessage.FromAddress = New DotNetOpenMail.EmailAddress(GetFrom, GetFromName, GetEncodingType, GetCharSetEncoding)
            emailMessage.HeaderCharSet = GetCharSetEncoding()
            emailMessage.HeaderEncoding = GetEncodingType()
            emailMessage.Subject = GetSubject()

            ' The Reply-To header is added when either the reply-to address or the reply-to name
            ' is non-empty.
            If String.Compare(GetReplyTo, "", True) <> 0 OrElse _
                String.Compare(GetReplyToName, "", True) <> 0 Then
                emailMessage.AddCustomHeader("Reply-To", New EmailAddress(GetReplyTo, GetReplyToName, GetEncodingType(), GetCharSetEncoding()).ToDataString)
            End If

            emailMessage.AddCustomHeader("X-Priority", Me.GetMessagePriority())

            '******************* Begin Loading up the attachements **************************
            attachements = Me.GetAttachments()

            For attachIndex = 0 To attachements.Count - 1
                ' Attachment paths that do not exist are skipped without any error.
                If System.IO.File.Exists(attachements(attachIndex)) Then
                    Dim attachment As New FileAttachment(New System.IO.FileInfo(attachements(attachIndex)))
                    emailMessage.AddMixedAttachment(attachment)
                End If
            Next
            '******************* End Loading Attachment **************************************

            '****** Setting the receipient list ****************************
            If GetToList() IsNot Nothing AndAlso GetToList().Count > 0 Then
                Dim newAddressCollection As New EmailAddressCollection
                Dim recIndex As Integer
                For recIndex = 0 To GetToList.Count - 1
                    Dim toAddress As String() = GetSendListInfo(GetToList(recIndex))
                    ' Only the last recipient's address survives the loop. It replaces
                    ' [@emailAddress] in image paths and HTML for every recipient of this message.
                    currentEmailAddress = toAddress(0)
                    newAddressCollection.Add(New EmailAddress(toAddress(0), toAddress(1), GetEncodingType, GetCharSetEncoding))
                Next
                emailMessage.ToAddresses.AddCollection(newAddressCollection)
            Else
                ' This return comes before the document is touched, so nothing needs restoring.
                Return False
            End If

            '******************* End receipient list ************************

            If Me.GetFormat = sendMessageFormat.PlainText Then
                emailMessage.TextPart = New TextAttachment(Me.GetBody())
                emailMessage.TextPart.Encoding = GetEncodingType()
                emailMessage.TextPart.CharSet = GetCharSetEncoding()
            Else
                ' This must run before the HTML part is built, because it stores the markup with
                ' cid: references through SetBody, and GetBody reads it back on the next line.
                ' Without a document, local images stay as plain file paths.
                If htmlDocument IsNot Nothing Then ProcessImageCollection(emailMessage, htmlDocument, currentEmailAddress, backgroundSrc)
                emailMessage.HtmlPart = New HtmlAttachment(Me.GetBody())
                emailMessage.HtmlPart.Encoding = GetEncodingType()
                emailMessage.HtmlPart.CharSet = GetCharSetEncoding()
            End If

            ' Authentication is used only when a user name or a password is set.
            If GetUserName() <> "" Or GetPassword() <> "" Then
                smtpServer.SmtpAuthToken = New SmtpAuth.SmtpAuthToken(GetUserName(), GetPassword())
            End If

            Try
                emailMessage.Send(smtpServer)

                Exit Try
            Catch ex As Exception
                ' The error is logged and passed on to the caller. The Finally block still
                ' restores the document.
                ExceptionLogger.WinAppLogError("Send email", ex)
                Throw ex
            Finally
                ' ProcessImageCollection rewrote src and background attributes in this live
                ' document to cid: values. This puts the editor's content back whether or not the
                ' send failed.
                If htmlDocument IsNot Nothing Then
                    If backgroundSrc <> "" Then
                        ' The body's own background is restored separately because innerHTML
                        ' covers only what is inside the body element.
                        htmlDocument.getElementsByTagName(bodyTag).item(0).background = backgroundSrc
                    End If
                    htmlDocument.body.innerHTML = GetBodyBackUp()
                End If

            End Try

            ' True only means that Send returned without an exception.
            Return True
        End Function

        'Process the email content's image and body background
        'Change the <img> , <embed> , <table background> , <body background>
        'Scr = local file  then change scr="c:\file.jpg"  ----->  src="cid:1234567890"
        'Background set to the local file  then change background="c:\file.jpg"  ----->  background="cid:1234567890"
        'Add the image to the attachment collection
        Private Function ProcessImageCollection(ByRef message As DotNetOpenMail.EmailMessage, ByVal htmDocument As HTMLDocument, ByVal captureImageEmailAddress As String, ByRef backgroundSrc As String)
            Dim html As String
            If htmDocument IsNot Nothing Then
                ' Get <img> tag into the img collection
                Dim embedList As IHTMLElementCollection = htmDocument.getElementsByTagName(embedTag)
                Dim imgElementCollection As IHTMLElementCollection = htmDocument.getElementsByTagName(imgTag)
                Dim bodyList As IHTMLElementCollection = htmDocument.getElementsByTagName(bodyTag)
                Dim tableList As IHTMLElementCollection = htmDocument.getElementsByTagName(tableTag)
                Dim tdElementCollection As IHTMLElementCollection = htmDocument.getElementsByTagName(tdTag)
                Dim rnd As New System.Random
                ' rnd.Next gives 0 to Int32.MaxValue - 1, and each embedded file adds one, so the
                ' counter is a Long. Starting at 2147483646 with three images gives 2147483646,
                ' 2147483647 and 2147483648. All five passes share the counter, so content IDs
                ' stay unique within the message.
                Dim attachIndex As Long
                attachIndex = rnd.Next 'To avoid the attachment content id duplicate when resume

                ' Handle the <embed> tag
                GetProcessImageCollection(message, embedList, captureImageEmailAddress, srcAtt, attachIndex)

                ' Handle the <body> <img> tag
                GetProcessImageCollection(message, imgElementCollection, captureImageEmailAddress, srcAtt, attachIndex)

                ' Handle the <body background ... >
                GetProcessImageCollection(message, bodyList, captureImageEmailAddress, backgroundAtt, attachIndex, backgroundSrc)

                ' Handle the <table background...>
                GetProcessImageCollection(message, tableList, captureImageEmailAddress, backgroundAtt, attachIndex)

                ' Handle the <td background ... >
                GetProcessImageCollection(message, tdElementCollection, captureImageEmailAddress, backgroundAtt, attachIndex)
            End If
            ' The html element's outerHTML is taken after all passes, so it includes the cid:
            ' references and the body tag's own attributes.
            html = ""
            ' Because mail server may have info for mail merge in form of [@emailAddress], it is possible that the link after attached will break
            ' Should avoid the link break 
            html = htmDocument.body.parentElement.outerHTML.Replace(imageLinkEmailMerge, captureImageEmailAddress)

            ' Following code is to remove the text "contentEditable=true" because when in design mode, web page will generate such field

            html = Replace(html, "contentEditable=true", "", 1, -1, CompareMethod.Binary)
            ' Both replacements are case-sensitive and remove only these exact unquoted forms.
            html = Replace(html, "contentEditable=false", "", 1, -1, CompareMethod.Binary)

            Me.SetBody(html)
        End Function

        ''' <summary>
        ''' For each element, embeds the local file named by attributeName as a related attachment and
        ''' points the attribute at it. contentId is the next content ID and is advanced for the caller.
        ''' </summary>
        Private Sub GetProcessImageCollection(ByRef message As DotNetOpenMail.EmailMessage, ByVal elements As IHTMLElementCollection, ByVal captureImageEmailAddress As String, ByVal attributeName As String, ByRef contentId As Long, Optional ByRef backgroundSrc As String = "")
            Dim aElement As IHTMLElement
            For Each aElement In elements
                Dim imgSrcString As String = aElement.getAttribute(attributeName, 0)
                Dim isFileUri As Boolean = False

                If imgSrcString IsNot Nothing AndAlso imgSrcString.Length <> 0 Then
                    Try
                        ' Only file: URIs become local paths. A string that is not an absolute URI
                        ' throws and is kept unchanged. Other schemes keep the full URI, which
                        ' then fails File.Exists.
                        Dim imgUri As New Uri(imgSrcString)
                        Select Case imgUri.Scheme
                            Case Uri.UriSchemeFile
                                imgSrcString = imgUri.LocalPath
                                isFileUri = True
                        End Select
                    Catch e As Exception
                        ' Nothing necessary 
                    End Try

                    ' LocalPath is already unescaped, so only other strings are unescaped here.
                    If Not isFileUri Then imgSrcString = Uri.UnescapeDataString(imgSrcString)
                    ' This is set for every element with a non-empty attribute, before merge
                    ' substitution and whether or not the file exists. Only the body pass passes
                    ' in the caller's variable, so if there are several body elements the last one
                    ' wins.
                    backgroundSrc = imgSrcString
                    imgSrcString = imgSrcString.Replace(imageLinkEmailMerge, captureImageEmailAddress)
                    ' Add file to message object need to have the full path of the file
                    If File.Exists(imgSrcString) Then
                        Dim fi As FileInfo = New System.IO.FileInfo(imgSrcString)
                        ' The content ID must match the cid: value written to the attribute
                        ' below.
                        Dim imageAttachment As New DotNetOpenMail.FileAttachment(fi, contentId.ToString)
                        imageAttachment.ContentType = MimeMapping.GetMimeMapping(fi.Name)
                        message.AddRelatedAttachment(imageAttachment)
                        aElement.setAttribute(attributeName, "cid:" & contentId, 1)
                        contentId += 1
                    End If
                End If

            Next
        End Sub

    End Class

End Namespace
