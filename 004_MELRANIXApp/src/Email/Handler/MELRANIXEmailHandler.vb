' Sends campaign e-mail over SMTP, either through a late-bound SMTPEmailHandler kept in emailHldr
' or by building and sending a message directly with the Lesnikowski client. It can also read a
' POP3 mailbox. Server details come from the constructor arguments or from
' MailServerConfigHandler, and each config handler is released with Remove in a Finally block. The
' main SendEmail overload does its work in order: it saves the body, mail-merges the first
' recipient's fields into the body, subject and attachments, checks that the attachment files
' exist, copies the campaign headers onto emailHldr, stamps the opt-out marker with the recipient
' address and then hands off to SendEmail(HTMLDocument). The caller's HTMLDocument and attachment
' list are changed in place along the way. The state shared between calls is _InitSuccess,
' _MailService, the one-shot _SendTestEmail flag and the Shared AttachmentIgnore switch.
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.App.Campaign.Entity
Imports mshtml
Imports Infrastructure
Imports Lesnikowski.Client
Imports Lesnikowski.Mail
Imports System.Web

Namespace Email.Handler
Public Class MELRANIXEmailHandler

#Region "Private Variables"
    ''' <summary>
    ''' Set only by InitSMTPEmailHandler. While it is False, SendEmail(HTMLDocument) returns False,
    ''' so a failed config lookup in New(mailService) gives a handler that sends nothing.
    ''' </summary>
    Private _InitSuccess As Boolean = False
    ''' <summary>
    ''' Only "SMTP" picks a send path. Any other value leaves emailHldr as Nothing, and the send
    ''' methods fall through to return False.
    ''' </summary>
    Private _MailService As String = ""
    Private _SendTestEmail As Boolean = False
    Private _OptOutEmailAddress As String = ""
    Private _CharSet As String = ""
    Private _Encoding As String = ""
    Private emailHldr As Object
    ''' <summary>
    ''' Shared by every instance. When it is 0, SendEmail and CreateMailMessage stop before sending
    ''' if an attachment path does not exist. Any other value skips that check.
    ''' </summary>
    Public Shared AttachmentIgnore As Int32
#End Region

    Public Sub New()
        Me.New("SMTP")
    End Sub

    ''' <summary>
    ''' Null arguments are turned into strings by Formatter.ReplaceNullString before use. No server
    ''' is contacted here, so the handler counts as initialised whatever the values are.
    ''' </summary>
    Public Sub New(ByVal mailService As String, ByVal hostName As String, ByVal portNo As String, ByVal userName As String, ByVal pwd As String, ByVal charSet As EmailHandler.sendCharSet, ByVal encoding As EmailHandler.sendMessageEncoding)
        _MailService = mailService
        InitSMTPEmailHandler(Formatter.ReplaceNullString(hostName), Formatter.ReplaceNullString(portNo), Formatter.ReplaceNullString(userName), Formatter.ReplaceNullString(pwd), charSet, encoding)
    End Sub

    ''' <summary>
    ''' Looks up SMTP host, port, credentials, charset and encoding from configuration. If
    ''' GetSMTPIncomingServerConfig returns False, or anything throws (the exception is swallowed),
    ''' InitSMTPEmailHandler is never called and the handler stays unusable.
    ''' </summary>
    Public Sub New(ByVal mailService As String)
        Dim charSet As EmailHandler.sendCharSet
        Dim encoding As EmailHandler.sendMessageEncoding
        Dim hostName, portNo, userName, pwd As String
        Dim mailConfigHldr As New MailServerConfigHandler(New Infrastructure.Application.AppSession)
        Try
            _MailService = mailService
            Select Case mailService
                Case "SMTP"
                    ' hostName, portNo, userName and pwd start unassigned here and are only read
                    ' after this call returns True.
                    If mailConfigHldr.GetSMTPIncomingServerConfig(mailService, hostName, portNo, userName, pwd) = True Then
                        mailConfigHldr.GetCharSetEncoding(mailService, charSet, encoding)
                        InitSMTPEmailHandler(hostName, portNo, userName, pwd, charSet, encoding)
                    End If

                Case Else

            End Select
        Catch ex As Exception
        Finally
            mailConfigHldr.Remove()
        End Try
    End Sub

    Private Sub InitSMTPEmailHandler(ByVal hostName As String, ByVal portNo As String, ByVal userName As String, ByVal password As String, ByVal charSet As EmailHandler.sendCharSet, ByVal encoding As EmailHandler.sendMessageEncoding)
        ' From here on, every later SetSubject/SetBody/SendEmail call on emailHldr goes to this
        ' one SMTPEmailHandler instance.
        _InitSuccess = True
        emailHldr = New SMTPEmailHandler(hostName, portNo, userName, password, charSet, encoding)
    End Sub

    ''' <summary>
    ''' The last step of the campaign overload. All Set* calls on emailHldr must already have been
    ''' made, because this only forwards the document.
    ''' </summary>
    Public Function SendEmail(ByVal htmlDocument As HTMLDocument) As Boolean
        If _InitSuccess = False Then Return False
        Select Case _MailService
            Case "SMTP"
                Return emailHldr.SendEmail(htmlDocument)
            Case Else
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Ignores emailHldr and _InitSuccess. It builds a new SMTPEmailHandler with its parameterless
    ''' constructor and returns that object's result, or False for any other service.
    ''' </summary>
    Public Function SendEmail()
        Dim smtpHldr As Object
        Select Case _MailService
            Case "SMTP"
                smtpHldr = New SMTPEmailHandler
                Return smtpHldr.SendEmail()
            Case Else
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Test send to a single address. The one-record list has a blank user name, and Nothing is
    ''' passed for the BCC list and the header record. MailMerge reads the header record's
    ''' DataFieldNames, so raising _SendTestEmail first keeps the merge from running on a Nothing
    ''' header.
    ''' </summary>
    Public Function SendEmail(ByVal campaignRO As CampaignRO, ByVal mailTo As String, ByVal htmlDocument As HTMLDocument, ByVal poweredBy As String, ByVal attachments As ArrayList, Optional ByVal msgContent As String = "")
        Dim campaignDtlTO As New CampaignDtlTO
        Dim campaignDtlRO As New CampaignDtlRO
        campaignDtlRO.FLD_EMAIL = mailTo
        campaignDtlRO.FLD_USER_NAME = ""
        ' The next SendEmail reads this flag once, skips the mail merge and clears it again.
        _SendTestEmail = True
        campaignDtlTO.AddRecord(campaignDtlRO)
        Return SendEmail(campaignRO, campaignDtlTO, Nothing, htmlDocument, Nothing, poweredBy, attachments, msgContent)
    End Function

    ''' <summary>
    ''' Same as the full overload with no BCC list and no test body.
    ''' </summary>
    Public Function SendEmail(ByVal campaignRO As CampaignRO, ByVal campaignDtlSendToTO As CampaignDtlTO, ByVal htmlDocument As HTMLDocument, ByVal campaignDtlHeaderRO As CampaignDtlRO, ByVal poweredBy As String, ByVal attachments As ArrayList)
        Return SendEmail(campaignRO, campaignDtlSendToTO, Nothing, htmlDocument, campaignDtlHeaderRO, poweredBy, attachments)
    End Function

    ''' <summary>
    ''' Returns False without sending if the handler is uninitialised or an attachment is missing.
    ''' On the missing-attachment path, Exit Function leaves the Boolean result at its default of
    ''' False.
    ''' </summary>
    Public Function SendEmail(ByVal campaignRO As CampaignRO, ByVal campaignDtlSendToTO As CampaignDtlTO, ByVal CampaignDtlBccTO As CampaignDtlTO, ByVal htmlDocument As HTMLDocument, ByVal campaignDtlHeaderRO As CampaignDtlRO, ByVal poweredBy As String, ByVal attachments As ArrayList, Optional ByVal sendTestMsgContent As String = "") As Boolean
        Dim attachmentTemp As ArrayList
        Dim i As Integer
        Try
            ' An ArrayList is a reference type, so attachmentTemp names the same list, not a copy.
            ' Element changes made by MailMerge show through both variables.
            attachmentTemp = attachments

            Dim tempBodyHtml As String

            ' tempBodyHtml keeps the unmerged body so it can be put back if the attachment check
            ' fails. It stays Nothing when no document is given.
            If Not htmlDocument Is Nothing Then
                tempBodyHtml = htmlDocument.body.innerHTML
                emailHldr.SetBodyBackUp(htmlDocument.body.outerHTML)
            End If

            ' The send-type comparison ignores case. Only ActiveRecord(0) is merged, so the body
            ' and subject are personalised for the first recipient even when the list has several.
            ' The subject is passed ByRef, so the merged subject is written back to campaignRO and
            ' read by SetSubject below.
            If String.Compare(campaignRO.FLD_SEND_TYPE, InfConstant.STR_ENABLE_MAIL_MERGE, True) = 0 AndAlso _SendTestEmail = False Then
                MailMerge(htmlDocument, campaignRO.FLD_EMAIL_SUBJECT, campaignDtlSendToTO.ActiveRecord(0), campaignDtlHeaderRO, attachments)
            End If
            ' Cleared on every call, so the next send merges normally.
            _SendTestEmail = False

            ' The first missing file stops the send. The body goes back to its pre-merge HTML and
            ' the function returns False before anything is passed to emailHldr.
            If AttachmentIgnore = 0 Then
                For i = 0 To attachments.Count - 1
                    If System.IO.File.Exists(attachments(i)) = False Then
                        attachments = attachmentTemp
                        htmlDocument.body.innerHTML = tempBodyHtml
                        Exit Function
                    End If
                Next
            End If

            emailHldr.SetSubject(campaignRO.FLD_EMAIL_SUBJECT)
            emailHldr.SetFrom(campaignRO.FLD_SEND_FROM)
            emailHldr.SetFromName(campaignRO.FLD_SENDER_NAME)
            emailHldr.SetReplyTo(campaignRO.FLD_REPLY_TO)
            emailHldr.SetReplyToName(campaignRO.FLD_SENDER_NAME)

            ' Added after the merge, so placeholders inside poweredBy are not replaced. For
            ' example, body "Hi" and poweredBy "X" give a newline followed by "Hi<P>&nbsp;</P>X".
            If poweredBy <> String.Empty AndAlso Not htmlDocument Is Nothing Then
                htmlDocument.body.innerHTML = ControlChars.NewLine + htmlDocument.body.innerHTML + "<P>&nbsp;</P>" + poweredBy
            End If

            ' Set before the format branch, so in plain-text mode with a document present, the
            ' innerText body set below replaces this text.
            If sendTestMsgContent <> "" Then
                emailHldr.SetBody(sendTestMsgContent)
            End If

            ' Any email type other than STR_EMAIL_HTML (compared without case) is sent as plain
            ' text. Its body is the document's innerText, so the markup is dropped.
            If String.Compare(campaignRO.FLD_EMAIL_TYPE, InfConstant.STR_EMAIL_HTML, True) = 0 Then
                emailHldr.SetFormat(EmailHandler.sendMessageFormat.HTML)
            Else
                emailHldr.SetFormat(EmailHandler.sendMessageFormat.PlainText)
                If Not htmlDocument Is Nothing Then
                    emailHldr.SetBody(htmlDocument.body.innerText)
                End If

            End If

            emailHldr.SetMessagePriority(EmailHandler.sendMessagePriority.Normal)
            ' Each recipient becomes an {email, name} pair. An empty list gives Nothing.
            emailHldr.SetToList(GetSendListInfo(campaignDtlSendToTO))
            emailHldr.SetAttachments(attachments)

            attachments = attachmentTemp

            'replace opt out msg with the recipient's email address
            ReplaceOptOutMsgWithEmail(htmlDocument, campaignDtlSendToTO)

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        ' The document now holds the merge results, the powered-by footer and the stamped opt-out
        ' line.
        Return SendEmail(htmlDocument)
    End Function

    ''' <summary>
    ''' Reads the opt-out config for _MailService. When it returns True and the body is not null,
    ''' every occurrence of the marker gets the first recipient's address appended in brackets. Any
    ''' exception is swallowed, which leaves the body unchanged.
    ''' </summary>
    Private Sub ReplaceOptOutMsgWithEmail(ByRef htmlDocument As HTMLDocument, ByVal campaignDtlSendToTO As CampaignDtlTO)
        Dim campaignDtlRO As CampaignDtlRO
        Dim optOutEmailAddress As String
        Dim optOutLine As String
        Dim linkDescription, footer As String
        Dim needOptOut As Boolean = False

        Dim mailConfigHldr As New MailServerConfigHandler(New Infrastructure.Application.AppSession)
        Try
            campaignDtlRO = campaignDtlSendToTO.ActiveRecord(0)
            If mailConfigHldr.GetOptOutEmailConfig(_MailService, optOutLine, linkDescription, footer, optOutEmailAddress, needOptOut) = True Then
                If Not htmlDocument.body.innerHTML Is Nothing Then
                    Dim unsubscribeFromMailingList As String = ""
                    ' A "+" at the first position is not counted. The configured opt-out subject
                    ' only decides which marker text is searched for and is not written into the body.
                    If optOutLine.IndexOf("+") > 0 Then
                        ' Only way to keep the + symbols... :(
                        optOutLine = "***+Please+do+not+change+this+line+*** Unsubscribe From Mailing List"
                    Else
                        optOutLine = "*** Please do not change this line *** Unsubscribe From Mailing List"
                    End If

                    unsubscribeFromMailingList = "*** Please do not change this line *** Unsubscribe From Mailing List"

                    Dim isGmail As Boolean = campaignDtlRO.FLD_EMAIL.IndexOf("@gmail.com") > 0

                    If isGmail Then
                        ' For these addresses the replacement is the URL-encoded marker instead.
                        ' HttpUtility.UrlEncode turns spaces into "+" and "+" into an escape
                        ' sequence.
                        unsubscribeFromMailingList = HttpUtility.UrlEncode(optOutLine)
                    End If

                    htmlDocument.body.innerHTML = htmlDocument.body.innerHTML.Replace(optOutLine, unsubscribeFromMailingList + "[" + campaignDtlRO.FLD_EMAIL + "]")
                End If
            End If
        Catch ex As Exception
        Finally
            mailConfigHldr.Remove()
        End Try
    End Sub

    ''' <summary>
    ''' Accepts any TableObject but casts each active record to CampaignDtlRO. Returns Nothing when
    ''' there are no active records, not an empty list.
    ''' </summary>
    Private Function GetSendListInfo(ByVal dtlTO As Infrastructure.Data.TableObject) As ArrayList
        Dim RecIndex As Integer
        If dtlTO.ActiveRecordCount <= 0 Then Return Nothing
        Dim activeList As New ArrayList
        Dim dtl As CampaignDtlRO
        Dim sendToInfo(1) As String
        For RecIndex = 0 To dtlTO.ActiveRecordCount - 1
            ' A new array on every pass is needed because Add stores the array reference. Reusing
            ' one array would make every entry show the last recipient.
            sendToInfo = New String(1) {}
            dtl = dtlTO.ActiveRecord(RecIndex)
            sendToInfo(0) = dtl.FLD_EMAIL
            sendToInfo(1) = dtl.FLD_USER_NAME
            activeList.Add(sendToInfo)
        Next RecIndex
        Return activeList
    End Function

    ''' <summary>
    ''' Replaces [@...] placeholders in the body and subject, and exact-match attachment entries,
    ''' with values from one data record. Captions are resolved to column names through the header
    ''' record. The trimmed result is written back to the body even when nothing matched.
    ''' </summary>
    Private Sub MailMerge(ByVal htmldocument As HTMLDocument, ByRef strSubject As String, ByVal campaignDtlDataRO As CampaignDtlRO, ByVal campaignDtlHeaderRO As CampaignDtlRO, ByVal attachments As ArrayList)
        Dim strContent As String
        Dim strFieldName As String
        Dim strColumnCaption As String
        Dim strColumnName As String
        Dim i, j As Integer

        strContent = htmldocument.body.innerHTML
        strContent = Formatter.ReplaceNullString(strContent).Trim
        ' strSubject is ByRef, so the trimmed, merged subject goes back to the caller.
        strSubject = Formatter.ReplaceNullString(strSubject).Trim

        'Replacing send date and time
        strFieldName = "[@Send Date]"
        ' The closing bracket makes "[@Send Date]" and "[@Send Date Time]" distinct, so the order
        ' of these replacements does not matter.
        strContent = strContent.Replace(strFieldName, Formatter.ToDispDate(Date.Now))
        strSubject = strSubject.Replace(strFieldName, Formatter.ToDispDate(Date.Now))
        strFieldName = "[@Send Time]"
        strContent = strContent.Replace(strFieldName, Formatter.ToDispTime(Date.Now))
        strSubject = strSubject.Replace(strFieldName, Formatter.ToDispTime(Date.Now))
        strFieldName = "[@Send Date Time]"
        strContent = strContent.Replace(strFieldName, Formatter.ToDispDateTime(Date.Now))
        strSubject = strSubject.Replace(strFieldName, Formatter.ToDispDateTime(Date.Now))

        ' [@Email] and [@Name] are replaced inside this loop. A header with no fields leaves them
        ' untouched, and after the first pass the repeats find nothing more to replace.
        For i = 0 To campaignDtlHeaderRO.DataFieldNames.Length - 1
            strFieldName = "[@Email]"
            strContent = strContent.Replace(strFieldName, campaignDtlDataRO.DataFieldValue(CampaignDtlImportRO.FN_EMAIL))
            strSubject = strSubject.Replace(strFieldName, campaignDtlDataRO.DataFieldValue(CampaignDtlImportRO.FN_EMAIL))

            strFieldName = "[@Name]"
            strContent = strContent.Replace(strFieldName, campaignDtlDataRO.DataFieldValue(CampaignDtlImportRO.FN_USER_NAME))
            strSubject = strSubject.Replace(strFieldName, campaignDtlDataRO.DataFieldValue(CampaignDtlImportRO.FN_USER_NAME))

            ' The header record stores each caption as the value of a column. For example, a COL3
            ' holding "City" gives the placeholder "[@City]", which is filled from the data
            ' record's COL3 once SearchColumnNameByCaption maps "City" back to COL3.
            strColumnCaption = campaignDtlHeaderRO.DataFieldValue(campaignDtlHeaderRO.DataFieldNames(i))
            strFieldName = "[@" + strColumnCaption + "]"
            strColumnName = SearchColumnNameByCaption(strColumnCaption, campaignDtlHeaderRO)
            ' A caption with no matching column leaves the placeholder in place.
            If String.Compare(strColumnName, "") <> 0 Then
                strContent = strContent.Replace(strFieldName, campaignDtlDataRO.DataFieldValue(strColumnName))
                strSubject = strSubject.Replace(strFieldName, campaignDtlDataRO.DataFieldValue(strColumnName))
            End If

            'To do the replacement for the attachment, if both are the same att, it will become dtl data value
            For j = 0 To attachments.Count - 1
                ' Only an entry exactly equal to the placeholder is replaced. This lets one
                ' attachment path vary by recipient.
                If strFieldName = attachments(j) Then
                    attachments(j) = campaignDtlDataRO.DataFieldValue(strColumnName)
                End If
            Next j
        Next i
        htmldocument.body.innerHTML = strContent
    End Sub
    ''' <summary>
    ''' Returns the first column whose non-blank caption matches strColumnCaption, ignoring case, or
    ''' "" when none does.
    ''' </summary>
    Private Function SearchColumnNameByCaption(ByVal strColumnCaption As String, ByVal campaignDtlHeaderRO As CampaignDtlRO) As String
        Dim i As Integer
        Dim hearder As String
        For i = 0 To campaignDtlHeaderRO.DataFieldNames.Length - 1
            hearder = Formatter.ReplaceNullString(campaignDtlHeaderRO.DataFieldValue(campaignDtlHeaderRO.DataFieldNames(i)))
            If String.Compare(hearder, "", True) <> 0 And String.Compare(hearder, strColumnCaption, True) = 0 Then
                Return campaignDtlHeaderRO.DataFieldNames(i)
            End If
        Next i
        Return ""
    End Function

    ''' <summary>
    ''' Logs in over SSL and walks messages 1 to MessageCount, since POP3 numbers messages from 1. A
    ''' MailException on one message is logged and the loop moves on. A ServerException ends the
    ''' session. Any other exception type propagates, and the connection is closed in Finally either
    ''' way.
    ''' </summary>
    Public Shared Sub Receive(ByVal ppUser As String, ByVal ppPassword As String, ByVal ppServer As String)
        Dim client As New Lesnikowski.Client.Pop3
        client.User = ppUser
        client.Password = ppPassword

        Try
            client.ConnectSSL(ppServer)
            client.Login()
            client.GetAccountStat()

            For i As Integer = 1 To client.MessageCount
                Try
                    Dim mmb As New Lesnikowski.Mail.SimpleMailMessageBuilder()
                    Dim m1 As Lesnikowski.Mail.ISimpleMailMessage = mmb.CreateFromEml(client.GetMessage(i))
                    Console.WriteLine("-- email {0} --", i)
                    Console.WriteLine(m1.Subject)
                    For Each a As Lesnikowski.Mail.Headers.MailBox In m1.From
                        Console.WriteLine("From: {0}<{1}>", a.Name, a.Address)
                    Next
                    ' Prints the HTML part when there is one, otherwise the text part.
                    If m1.HtmlData IsNot Nothing Then
                        Console.WriteLine(m1.HtmlDataString)
                    Else
                        Console.WriteLine(m1.TextDataString)
                    End If

                    For Each a As Lesnikowski.Mail.MimeData In m1.Attachments
                        Console.WriteLine(a.FileName)
                        Dim saveDir As String = System.IO.Path.GetFullPath("c:\")
                        ' GetFileName drops any directory part of the attachment name, and the
                        ' full-path comparison saves only files that land directly in c:\.
                        ' Nameless attachments, and names already there, are skipped.
                        Dim saveName As String = System.IO.Path.GetFileName(a.FileName)
                        If Not String.IsNullOrEmpty(saveName) Then
                            Dim savePath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(saveDir, saveName))
                            If String.Equals(System.IO.Path.GetDirectoryName(savePath), saveDir, StringComparison.OrdinalIgnoreCase) AndAlso Not System.IO.File.Exists(savePath) Then
                                a.Save(savePath)
                            End If
                        End If
                    Next
                Catch ex As Lesnikowski.Mail.MailException
                    Console.WriteLine(ex.Message)
                End Try
            Next


        Catch ex As Lesnikowski.Client.ServerException
            Console.WriteLine(ex.Message)
        Finally
            client.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Reads the SMTP SSL config and sends only when the SSL setting equals 1. sslConnection is
    ''' ByRef and gets the configured value even when nothing is sent. The result is True only after
    ''' SendMessage succeeds. Server errors, and anything caught by the outer handler, are printed
    ''' and give False.
    ''' </summary>
    Public Function Send(ByVal attchments As ArrayList, ByVal emailBody As String, ByRef sslConnection As String, ByVal sendTestEmail As String, ByVal campaignRO As CampaignRO, ByVal campaignDtlSendToTO As CampaignDtlTO, ByVal htmlDocument As HTMLDocument, ByVal campaignDtlHeaderRO As CampaignDtlRO) As Boolean

        Dim mailService As String
        Dim HostName, PortNo, UserName, Password, sslConn, optOutSsl As String

        Dim hardBounceSsl As String

        Dim mailConfigHldr As New MailServerConfigHandler(New Infrastructure.Application.AppSession)
        Try
            mailService = "SMTP"
            Select Case mailService
                Case "SMTP"
                    If mailConfigHldr.GetSSLConfig(mailService, HostName, PortNo, UserName, Password, sslConn, optOutSsl, hardBounceSsl) Then

                        sslConnection = sslConn
                        ' The string is converted to Double for this comparison, so "1" and "1.0"
                        ' both match. A non-numeric value throws, and the outer Catch turns that
                        ' into False.
                        If sslConnection = 1.0 Then
                            Dim message As Lesnikowski.Mail.ISimpleMailMessage = CreateMailMessage(campaignRO.FLD_SEND_FROM, sendTestEmail, attchments, emailBody, campaignRO, campaignDtlSendToTO, htmlDocument, campaignDtlHeaderRO)
                            Dim client As New Lesnikowski.Client.Smtp()
                            client.User = Trim(UserName)
                            client.Password = Trim(Password)

                            Try
                                ' A non-numeric port makes CInt throw. The inner Catch only
                                ' handles ServerException, so this goes to the outer handler after
                                ' Close has run.
                                client.Connect(Trim(HostName), CInt(PortNo))

                                client.Ehlo(Lesnikowski.Client.HeloType.Ehlo, "solritia")
                                ' STARTTLS comes after EHLO and before Login, so the credentials
                                ' are sent only once TLS is in place.
                                client.StartTLS()
                                client.Login()
                                client.SendMessage(message)
                                Return True

                            Catch ex As Lesnikowski.Client.ServerException
                                Console.WriteLine(ex.Message)
                                Return False
                            Finally
                                client.Close()
                            End Try
                        End If
                    End If
                Case Else

            End Select
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            mailConfigHldr.Remove()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Always merges the first active record. When mailto is Nothing, it saves the merged body,
    ''' merges again, checks the attachments, stamps the opt-out line and takes the recipient
    ''' address from that record. The missing-attachment path returns Nothing. The body is reset to
    ''' tempbody after building, which stays "" when mailto is supplied.
    ''' </summary>
    Function CreateMailMessage(ByVal mailFrom As String, ByVal mailto As String, ByVal attchments As ArrayList, ByVal eBody As String, ByVal campaignRO As CampaignRO, ByVal campaignDtlSendToTO As CampaignDtlTO, ByVal htmlDocument As HTMLDocument, ByVal campaignDtlHeaderRO As CampaignDtlRO) As Lesnikowski.Mail.ISimpleMailMessage
        Dim campaignDtlRO As CampaignDtlRO
        Dim tempAttch As ArrayList
        Dim tempbody As String = ""

        MailMerge(htmlDocument, campaignRO.FLD_EMAIL_SUBJECT, campaignDtlSendToTO.ActiveRecord(0), campaignDtlHeaderRO, attchments)

        If (mailto Is Nothing) Then
            Dim mailConfigHldr As New MailServerConfigHandler(New Infrastructure.Application.AppSession)
            Dim OptOutEmailAddress As String = ""
            Try
                tempAttch = attchments
                tempbody = htmlDocument.body.innerHTML
                MailMerge(htmlDocument, campaignRO.FLD_EMAIL_SUBJECT, campaignDtlSendToTO.ActiveRecord(0), campaignDtlHeaderRO, attchments)

                If AttachmentIgnore = 0 Then
                    For i As Int32 = 0 To attchments.Count - 1
                        ' Unlike SendEmail, this check skips blank entries. Only a non-blank path
                        ' that does not exist stops the build.
                        If Not System.IO.File.Exists(attchments(i)) And Not Trim(CType(attchments(i), String)) = "" Then
                            attchments = tempAttch
                            htmlDocument.body.innerHTML = tempbody
                            Exit Function
                        End If
                    Next
                End If

                ReplaceOptOutMsgWithEmail(htmlDocument, campaignDtlSendToTO)
                campaignDtlRO = campaignDtlSendToTO.ActiveRecord(0)
            Catch ex As Exception
            Finally
                mailConfigHldr.Remove()
            End Try
            ' The address comes from the first active record, the same one used for the merge.
            mailto = campaignDtlRO.FLD_EMAIL
        End If

        Dim messageBuilder As New Lesnikowski.Mail.SimpleMailMessageBuilder()
        messageBuilder.Subject = campaignRO.FLD_EMAIL_SUBJECT
        messageBuilder.From.Add(New Lesnikowski.Mail.Headers.MailBox("<" + mailFrom + ">", mailFrom))
        messageBuilder.To.Add(New Lesnikowski.Mail.Headers.MailBox("<" + mailto + ">", mailto))
        ' outerHTML includes the body element itself.
        messageBuilder.SetHtmlData(htmlDocument.body.outerHTML)

        ' Missing files are skipped here without any error.
        For i As Integer = 0 To attchments.Count - 1
            If (System.IO.File.Exists(attchments(i))) Then
                messageBuilder.AddAttachment(attchments(i))
            End If
        Next i

        Dim message As Lesnikowski.Mail.ISimpleMailMessage = messageBuilder.Create()
        Dim msgBuilder As String = message.GetSmtpData()
        htmlDocument.body.innerHTML = tempbody
        Return message
    End Function


End Class
End Namespace
