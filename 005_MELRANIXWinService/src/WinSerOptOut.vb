Imports System.ServiceProcess
Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.Setting
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.WinService.Common
Imports MELRANIX.WinService.Common.Mail
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler
Imports Infrastructure.Application
Imports Infrastructure.Data
Imports Infrastructure.Db
Imports Infrastructure.Lib
Imports Infrastructure.Interface
Imports Infrastructure.Logging
Imports Lesnikowski.Mail
Imports Lesnikowski.Client
Imports Lesnikowski.Parsing
Imports System.Net.Mail
''' <summary>
''' Runs as a Windows service that polls two POP3 mailboxes on a timer: the opt-out mailbox first,
''' then the bounce mailbox. Each pass reads the mailbox settings from the database through
''' RequestServiceHandling, then takes one of two paths. When the SSL flag is "1", it reads and
''' deletes messages with the Lesnikowski Pop3 client; otherwise it connects the POP3Client field
''' through ConnectPOP3 and hands the mailbox to UpdateOptOutList or UpdateBounceList. The fields
''' m_POP3, m_Connect and m_DBConn are shared between these methods. m_isRunning and the timer's
''' stop/start keep passes from overlapping.
''' </summary>
Public Class WinSerOptOut
    Inherits System.ServiceProcess.ServiceBase
    ''' <summary>
    ''' Replaced with a new handler for each bounce message, and again in UpdateBounceList, so it
    ''' carries no state from one message to the next.
    ''' </summary>
    Dim winSerBounceListHandler As WinSerBounceHandler
    Dim winSerOptOutListHandler As WinSerOptOutHandler
    Dim i As Int32 = 0
#Region " Component Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run first because it creates and enables the timer; the session
    ''' that every handler needs is built straight after.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Component Designer.
        InitializeComponent()

        ' Builds m_MELRANIXSession before OnStart can let the timer fire.
        InitVariables()
    End Sub

    'WinSerOptOut overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only a managed dispose releases the designer components; the base class is always
        ' disposed.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    Shared Sub Main()
        ' ServiceBase.Run blocks for the life of the process and dispatches start, stop and
        ' shutdown to the instance in this array.
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one user Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object. For example,
        '
        '   ServicesToRun = New System.ServiceProcess.ServiceBase () {New Service1, New MySecondUserService}
        '
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New WinSerOptOut}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    Friend WithEvents Timer1 As New System.Timers.Timer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        CType(Timer1, System.ComponentModel.ISupportInitialize).BeginInit()

        '
        'Timer1
        '
        Timer1.Enabled = True

        '
        'WinSerOptOut
        '
        Me.ServiceName = "PR-MMM Service"
        CType(Timer1, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub
#End Region
    ''' <summary>
    ''' One session is shared by every handler this class creates; it is built once in
    ''' InitVariables.
    ''' </summary>
    Protected m_MELRANIXSession As MELRANIXSession
    ''' <summary>
    ''' Used only on the non-SSL path; it is created and logged in by ConnectPOP3 and closed by
    ''' DisposePOP3Service.
    ''' </summary>
    Private m_POP3 As POP3Client
    ''' <summary>
    ''' True only after a successful POP3Client login, so that Quit is sent only when a session
    ''' exists.
    ''' </summary>
    Private m_Connect As Boolean = False
    ''' <summary>
    ''' Guards Timer1_Elapsed, because System.Timers.Timer raises Elapsed on pool threads and a long
    ''' pass could otherwise overlap the next tick.
    ''' </summary>
    Private m_isRunning As Boolean = False
    ''' <summary>
    ''' Set only while RequestServiceHandling holds a configuration transaction; CloseDBConnection
    ''' closes it if it is still set when the service stops.
    ''' </summary>
    Private m_DBConn As DbConn
    Private Sub InitVariables()
        Dim langId As String = ""
        Dim clientIP As String = ""
        Dim clientHost As String = ""
        Dim userRec As String = ""
        Dim compCd As String
        Dim compName As String
        ' compCd and compName are never assigned, so they reach the session as Nothing, together
        ' with the blank client fields.
        m_MELRANIXSession = New MELRANIXSession(langId, clientIP, clientHost, _
            userRec, Nothing, Nothing, Nothing, True, 0, "", False, False, compCd, compName)
    End Sub

    ''' <summary>
    ''' The timer is already enabled by InitializeComponent; enabling it again here after the
    ''' handlers are attached is harmless.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        AddHandler Timer1.Elapsed, AddressOf Timer1_Elapsed
        AddHandler Timer1.Disposed, AddressOf Timer1_Disposed
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Closes the database connection before stopping the timer; a pass that is already running is
    ''' not waited for.
    ''' </summary>
    Protected Overrides Sub OnStop()
        CloseDBConnection()
        Timer1.Stop()
    End Sub
    ''' <summary>
    ''' Returns the records of newOptOutTO whose email is not found in dbOptOutTO. For example, if
    ''' new holds a and b and the database holds a, only b is returned. Records inside newOptOutTO
    ''' are not compared with each other, so a repeated new address is added twice.
    ''' </summary>
    Private Function OptOutEmail(ByVal dbOptOutTO As OptOutTO, ByVal newOptOutTO As OptOutTO) As OptOutTO
        Dim bouncedRecepientList As New ArrayList
        Dim i As Long
        Dim optOutRO As New OptOutRO
        Dim addedOptOutTO As New OptOutTO
        ' ActiveRecordCount is zero-based here, so an empty newOptOutTO returns an empty result.
        For i = 0 To newOptOutTO.ActiveRecordCount - 1
            Dim resultList As New ArrayList
            optOutRO = newOptOutTO.ActiveRecord(i)
            resultList = dbOptOutTO.Search(OptOutRO.FN_EMAIL.ToUpper, optOutRO.FLD_EMAIL, True)
            ' A record is added only when the search finds no match.
            If resultList.Count <= 0 Then
                addedOptOutTO.AddRecord(optOutRO)
            End If
        Next
        Return addedOptOutTO
    End Function

    ''' <summary>
    ''' Returns True only when Login succeeds. A failed login returns False and leaves m_Connect
    ''' False, so DisposePOP3Service will not send Quit.
    ''' </summary>
    Private Function ConnectPOP3(ByVal pop3Address As String, ByVal pop3UserName As String, ByVal pop3Pwd As String, ByVal pop3PortNo As Int16) As Boolean
        Try
            m_POP3 = New POP3Client(pop3Address, pop3UserName, pop3Pwd, pop3PortNo)
            m_POP3.IncreaseNetworkCompatible = True
            ' m_Connect is set only here, so the Quit in DisposePOP3Service is tied to a
            ' successful login.
            If m_POP3.Login() = True Then
                m_Connect = True
                Return True
            Else
                Return False
            End If
        Catch exp As Exception
            ' Logs the error with the file name, then rethrows so that the caller's pass is
            ' abandoned.
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' Reads POP3 host, user, password, port and SSL flag into the ByRef arguments. requestType "0"
    ''' selects the bounce mailbox and "1" the opt-out mailbox. The comparison ignores case; any
    ''' other value reads nothing and returns False.
    ''' </summary>
    Private Function RequestServiceHandling(ByVal requestType As String, ByRef pop3Address As String, ByRef pop3UserName As String, ByRef pop3Pwd As String, ByRef pop3PortNo As Int16, ByRef connectSSL As String) As Boolean
        Dim mailServerConfigHandler As New MailServerConfigHandler(m_MELRANIXSession)
        Dim requestResult As Boolean = False
        Dim mailServerTransaction As AppTransaction
        mailServerTransaction = mailServerConfigHandler.Transaction
        ' The configuration reads run inside their own transaction, which is committed before any
        ' mail is handled.
        mailServerTransaction.BeginTrans()
        mailServerConfigHandler.Transaction = mailServerTransaction
        Dim serverType As String = "SMTP"

        Dim mailServerConfigRO As New MailServerConfigRO

        ' Exposes the transaction's connection only for the duration of the read, so
        ' CloseDBConnection can close it if the service stops at that moment.
        m_DBConn = mailServerConfigHandler.Transaction.GetDbConn

        If String.Compare(requestType, "0", True) = 0 Then
            If mailServerConfigHandler.GetBouncePOP3Config(serverType, requestResult, pop3Address, pop3UserName, pop3Pwd, pop3PortNo, connectSSL) Then

            End If
        ElseIf String.Compare(requestType, "1", True) = 0 Then
            ' requestResult is filled ByRef by the handler and decides whether the caller connects
            ' at all.
            mailServerConfigHandler.GetOptOutPOP3Config(serverType, requestResult, pop3Address, pop3UserName, pop3Pwd, pop3PortNo, connectSSL)
        End If
        mailServerTransaction.CommitTrans()
        mailServerConfigHandler.Remove()
        ' Cleared after the handler is removed; from here on, the stored connection is no longer
        ' this transaction's.
        m_DBConn = Nothing
        Return requestResult
    End Function
    ''' <summary>
    ''' Handles the bounce mailbox. Each message is classified as a hard or soft bounce, the bounce
    ''' lists are updated, and the message is deleted only when that update succeeds.
    ''' </summary>
    Private Sub DoPOP3Service()
        Try
            Dim connectSSL As String
            Dim pop3Address As String
            Dim pop3PortNo As Int16
            Dim pop3Pwd As String
            Dim pop3UserName As String
            ' "0" selects the bounce mailbox configuration; a False result skips the pass
            ' entirely.
            If RequestServiceHandling("0", pop3Address, pop3UserName, pop3Pwd, pop3PortNo, connectSSL) Then

                ' Only the exact string "1" selects the SSL client; any other value falls through
                ' to the plain POP3Client path.
                If connectSSL = "1" Then
                    Dim pop3Bounce As New Pop3
                    pop3Bounce.User = pop3UserName
                    pop3Bounce.Password = pop3Pwd
                    Try
                        ' The SSL path connects by host only; the configured port number is not
                        ' used here.
                        pop3Bounce.ConnectSSL(pop3Address)
                        pop3Bounce.Login()
                        pop3Bounce.GetAccountStat()
                        ' POP3 message numbers are 1-based, and MessageCount comes from the
                        ' GetAccountStat call just before the loop.
                        For emailNo As Int32 = 1 To pop3Bounce.MessageCount
                            Try
                                Dim builder As New SimpleMailMessageBuilder()
                                ' Each raw message is parsed into a simple message object so that
                                ' its headers, bodies and attachments can be read.
                                Dim email As ISimpleMailMessage = _
                                   builder.CreateFromEml(pop3Bounce.GetMessage(emailNo))
                                Console.WriteLine("-- email {0} --", emailNo)
                                Console.WriteLine(email.Subject)
                                For Each mb As Lesnikowski.Mail.Headers.MailBox In email.From
                                    Console.WriteLine("From: {0}<{1}>", _
                                    mb.Name, mb.Address)
                                Next

                                If email.HtmlData IsNot Nothing Then
                                    Console.WriteLine(email.HtmlDataString)
                                Else
                                    Console.WriteLine(email.TextDataString)
                                End If
                                For Each a As Lesnikowski.Mail.MimeData In email.Attachments
                                    Console.WriteLine(a.FileName)
                                    ' Attachments are written only when GetAttachmentSavePath
                                    ' returns a usable path; otherwise they are skipped.
                                    Dim savePath As String = GetAttachmentSavePath(a.FileName)
                                    If savePath IsNot Nothing Then
                                        a.Save(savePath)
                                    End If
                                Next

                                ' Copies the parsed message into the application's EMail type.
                                ' Each address list becomes semicolon-terminated text, so two
                                ' senders give "a@x;b@y;".
                                Dim newEmail As New EMail
                                Dim tmpMailList As New ArrayList
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.From
                                    newEmail.From = newEmail.From + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.Bcc
                                    newEmail.Bcc = newEmail.Bcc + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.Cc
                                    newEmail.Cc = newEmail.Cc + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.ReplyTo
                                    newEmail.ReplyTo = newEmail.ReplyTo + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.To
                                    newEmail.To = newEmail.To + mailBox.Address + ";"
                                Next

                                ' The HTML body is preferred when present. Both branches keep the
                                ' full SMTP source for the bounce checks.
                                If email.HtmlData IsNot Nothing Then
                                    newEmail.Body = email.HtmlDataString
                                    newEmail.BodyContent = email.HtmlDataString
                                    newEmail.m_SourceCode = DirectCast(email, ISmtpMail).GetSmtpData
                                Else
                                    newEmail.Body = email.TextDataString
                                    newEmail.BodyContent = email.TextDataString
                                    newEmail.m_SourceCode = DirectCast(email, ISmtpMail).GetSmtpData
                                End If
                                newEmail.Date = email.Date
                                newEmail.InReplyTo = email.InReplyTo
                                newEmail.Subject = email.Subject
                                winSerBounceListHandler = New WinSerBounceHandler(m_MELRANIXSession, m_DBConn)
                                Dim bounceStatus As Int32
                                ' 2 stands for "not a bounce". It stays 2 unless one of the checks
                                ' below matches.
                                bounceStatus = 2

                                ' The hard check reads the HTML body string, while the soft check
                                ' reads newEmail.Body, which falls back to text when there is no
                                ' HTML.
                                If winSerBounceListHandler.IsHardBounce(email.HtmlDataString) Then
                                    bounceStatus = Infrastructure.InfConstant.BOUNCE_HARD_TYPE
                                ElseIf bounceStatus <> 0 Then
                                    If winSerBounceListHandler.IsSoftBounce(newEmail.Body) Then
                                        bounceStatus = Infrastructure.InfConstant.BOUNCE_SOFT_TYPE
                                    End If
                                End If
                                Dim mailCollection As New ArrayList
                                ' The affected addresses are collected only for a detected bounce.
                                ' Otherwise the update below receives an empty list with status 2.
                                If bounceStatus < 2 Then
                                    ' This path uses the variant that leaves out Reply-To, unlike
                                    ' UpdateBounceList, which calls RefreshMailCollection.
                                    mailCollection = winSerBounceListHandler.RefreshMailCollectionWithoutReplyTo(newEmail)
                                    winSerBounceListHandler.IsValidBounceEmails(mailCollection)
                                End If
                                If winSerBounceListHandler.UpdateBounceLists(mailCollection, bounceStatus, newEmail) Then
                                    ' The message is deleted only after the lists are updated, so
                                    ' a failed update leaves the mail for the next pass.
                                    pop3Bounce.DeleteMessage(emailNo)
                                End If

                            Catch ex As Lesnikowski.Mail.MailException
                                ' A parse failure affects only this message; the loop moves on to
                                ' the next number.
                                Console.WriteLine(ex.Message)
                            End Try
                        Next
                    Catch ex As Lesnikowski.Client.ServerException
                        ' A server error ends the whole loop; the Finally still closes the
                        ' connection.
                        Console.WriteLine(ex.Message)
                    Finally
                        pop3Bounce.Close(False)

                    End Try
                Else
                    ' On the non-SSL path, m_POP3 must be logged in before UpdateBounceList reads
                    ' from it.
                    If ConnectPOP3(pop3Address, pop3UserName, pop3Pwd, pop3PortNo) Then
                        Try
                            UpdateBounceList()
                        Catch exp As Exception
                            Throw exp
                        End Try
                    End If
                End If
            End If
        Catch exp As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
            Throw exp
        End Try
        ' Reached only when no exception escaped. On failure, the timer's Finally closes the POP3
        ' session instead.
        DisposePOP3Service()

    End Sub
    ''' <summary>
    ''' Does the same bounce handling as the SSL path, but through m_POP3. It must be called only
    ''' after ConnectPOP3 succeeds.
    ''' </summary>
    Private Sub UpdateBounceList()
        winSerBounceListHandler = New WinSerBounceHandler(m_MELRANIXSession, m_DBConn)
        Dim i As Int64
        Dim bounceMail As New EMail
        Dim bounceStatus As Int32
        Dim mailCollection As ArrayList
        Dim pop3BounceList As New ArrayList
        bounceStatus = 2
        ' The list gives the UniqueIDs; each full message is fetched separately below.
        pop3BounceList = m_POP3.GetMailList(False)
        Try
            For i = 0 To pop3BounceList.Count - 1
                Try
                    ' Reset for every message so that one mail's classification never carries over
                    ' to the next.
                    bounceStatus = 2
                    bounceMail = pop3BounceList(i)
                    bounceMail = m_POP3.RetrieveMail(bounceMail.UniqueID)
                    ' Both checks here read the raw source of the message rather than a parsed
                    ' body.
                    If winSerBounceListHandler.IsHardBounce(bounceMail.SourceCode) Then
                        bounceStatus = Infrastructure.InfConstant.BOUNCE_HARD_TYPE
                    ElseIf bounceStatus <> 0 Then
                        If winSerBounceListHandler.IsSoftBounce(bounceMail.SourceCode) Then
                            bounceStatus = Infrastructure.InfConstant.BOUNCE_SOFT_TYPE
                        End If
                    End If
                    mailCollection = New ArrayList
                    If bounceStatus < 2 Then
                        ' RefreshMailCollection works on the whole EMail, including its Reply-To
                        ' addresses.
                        mailCollection = winSerBounceListHandler.RefreshMailCollection(bounceMail)
                        winSerBounceListHandler.IsValidBounceEmails(mailCollection)
                    End If
                    If winSerBounceListHandler.UpdateBounceLists(mailCollection, bounceStatus, bounceMail) Then
                        ' Deleted by UniqueID only after the lists are updated.
                        m_POP3.DeleteMail(bounceMail.UniqueID)
                    End If
                Catch ex As Exception
                    ' A failure on one message is logged and the rest of the mailbox is still
                    ' processed.
                    ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", ex)
                End Try
            Next
        Catch exp As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
            Throw exp
        End Try
    End Sub


    ''' <summary>
    ''' Sends Quit only for a logged-in session. If Quit throws, m_Connect stays True and the error
    ''' is logged and rethrown.
    ''' </summary>
    Private Sub DisposePOP3Service()
        Try
            If m_Connect = True Then
                m_POP3.Quit()
            End If
            m_Connect = False
        Catch exp As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
            Throw exp
        End Try
    End Sub
    ''' <summary>
    ''' Collects unsubscribe addresses from the subjects of mail in the mailbox. The first mail for
    ''' an address adds it to the result and its UniqueID to deleteMailList. Later mails for the
    ''' same address go to duplicateMailList and deleteDuplicateList. The three ByRef lists must
    ''' already exist.
    ''' </summary>
    Private Function GetOptOutList(ByRef deleteMailList As ArrayList, ByRef deleteDuplicateList As ArrayList, ByRef duplicateMailList As ArrayList) As ArrayList
        Dim commonHandler As New WinSerCommonHandler
        Dim optoutMail As New EMail
        Dim emailAddress As String
        Dim i As Int32
        Dim mailList As New ArrayList
        Dim optoutList As New ArrayList
        mailList = m_POP3.GetMailList(False)
        For i = 0 To mailList.Count - 1
            optoutMail = mailList(i)
            ' The list entry holds only an ID, so the full message is fetched before its subject
            ' is read.
            optoutMail = m_POP3.RetrieveMail(optoutMail.UniqueID)
            If commonHandler.isUnsubscribMail(optoutMail.Subject) Then
                emailAddress = commonHandler.GetUnsubscribAddressFromSubject(optoutMail.Subject)
                ' ArrayList.Contains compares with String.Equals, so the match is case-sensitive:
                ' "A@x" and "a@x" are kept as two addresses.
                If Not (optoutList.Contains(emailAddress)) Then
                    optoutList.Add(emailAddress)
                    deleteMailList.Add(optoutMail.UniqueID)
                Else
                    duplicateMailList.Add(emailAddress)
                    deleteDuplicateList.Add(optoutMail.UniqueID)
                End If
            End If
        Next
        Return optoutList
    End Function

    ''' <summary>
    ''' Handles the opt-out mailbox through m_POP3. Every message is passed to the handler; only
    ''' those flagged as unsubscribe mail are saved to a file, and any message the handler accepts
    ''' is deleted.
    ''' </summary>
    Private Sub UpdateOptOutList()
        Dim commonHandler As New WinSerCommonHandler
        Dim optoutMail As New EMail
        Dim emailAddress As String
        Dim isOptoutMail As Boolean
        Dim i As Int64
        Dim mailList As New ArrayList
        Dim filePath As String
        Try
            mailList = m_POP3.GetMailList(False)
            For i = 0 To mailList.Count - 1
                Try
                    optoutMail = mailList(i)
                    optoutMail = m_POP3.RetrieveMail(optoutMail.UniqueID)
                    ' The subject alone decides whether a mail is an opt-out request.
                    isOptoutMail = commonHandler.isUnsubscribMail(optoutMail.Subject)
                    If isOptoutMail Then
                        emailAddress = commonHandler.GetUnsubscribAddressFromSubject(optoutMail.Subject)
                    End If
                    winSerOptOutListHandler = New WinSerOptOutHandler(m_MELRANIXSession, m_DBConn)
                    ' Non-opt-out mail is also passed in, with the flag False, so the handler
                    ' decides whether it may be deleted.
                    If winSerOptOutListHandler.UpdateOptOutLists(emailAddress, optoutMail, isOptoutMail) = True Then
                        If isOptoutMail Then
                            ' The handler chooses the file location from the address; the mail is
                            ' saved there before it is deleted from the server.
                            filePath = winSerOptOutListHandler.GetFilePathLocation(emailAddress)
                            optoutMail.SaveToFile(filePath, False)
                        End If
                        m_POP3.DeleteMail(optoutMail.UniqueID)
                    End If
                Catch ex As Exception
                    ' A failure on one message is logged and the loop continues with the next.
                    ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", ex)
                End Try

            Next

        Catch exp As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
            Throw exp
        End Try
    End Sub

    ''' <summary>
    ''' Handles the opt-out mailbox. It uses the same SSL or non-SSL split as DoPOP3Service, but
    ''' records unsubscribe requests instead of bounces.
    ''' </summary>
    Private Sub DoOptOutService()
        Try
            Dim connectSSL As String
            Dim pop3Address As String
            Dim pop3PortNo As Int16
            Dim pop3Pwd As String
            Dim pop3UserName As String
            Dim deleteMailList As New ArrayList
            Dim deleteDuplicateList As New ArrayList
            Dim duplicateMailList As New ArrayList
            ' "1" selects the opt-out mailbox configuration.
            If RequestServiceHandling("1", pop3Address, pop3UserName, pop3Pwd, pop3PortNo, connectSSL) Then

                If connectSSL = "1" Then
                    Dim pop3OptOut As New Pop3
                    pop3OptOut.User = pop3UserName
                    pop3OptOut.Password = pop3Pwd
                    Try
                        ' As with the bounce path, only the host is used and the port is not.
                        pop3OptOut.ConnectSSL(pop3Address)
                        pop3OptOut.Login()
                        pop3OptOut.GetAccountStat()
                        For emailNo As Int32 = 1 To pop3OptOut.MessageCount
                            Try
                                Dim builder As New SimpleMailMessageBuilder()
                                Dim email As ISimpleMailMessage = _
                                   builder.CreateFromEml(pop3OptOut.GetMessage(emailNo))
                                Console.WriteLine("-- email {0} --", emailNo)
                                Console.WriteLine(email.Subject)
                                For Each mb As Lesnikowski.Mail.Headers.MailBox In email.From
                                    Console.WriteLine("From: {0}<{1}>", _
                                    mb.Name, mb.Address)
                                Next

                                If email.HtmlData IsNot Nothing Then
                                    Console.WriteLine(email.HtmlDataString)
                                Else
                                    Console.WriteLine(email.TextDataString)
                                End If
                                For Each a As Lesnikowski.Mail.MimeData In email.Attachments
                                    Console.WriteLine(a.FileName)
                                    Dim savePath As String = GetAttachmentSavePath(a.FileName)
                                    If savePath IsNot Nothing Then
                                        a.Save(savePath)
                                    End If
                                Next
                                ' Built the same way as the bounce EMail so that the opt-out
                                ' handler sees the same fields on both paths.
                                Dim optoutMail As EMail
                                Dim commonHandler As New WinSerCommonHandler
                                optoutMail = New EMail
                                Dim tmpMailList As New ArrayList
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.From
                                    optoutMail.From = optoutMail.From + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.Bcc
                                    optoutMail.Bcc = optoutMail.Bcc + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.Cc
                                    optoutMail.Cc = optoutMail.Cc + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.ReplyTo
                                    optoutMail.ReplyTo = optoutMail.ReplyTo + mailBox.Address + ";"
                                Next
                                For Each mailBox As Lesnikowski.Mail.Headers.MailBox In email.To
                                    optoutMail.To = optoutMail.To + mailBox.Address + ";"
                                Next
                                If email.HtmlData IsNot Nothing Then
                                    optoutMail.Body = email.HtmlDataString
                                    optoutMail.BodyContent = email.HtmlDataString
                                    optoutMail.m_SourceCode = DirectCast(email, ISmtpMail).GetSmtpData
                                Else
                                    optoutMail.Body = email.TextDataString
                                    optoutMail.BodyContent = email.TextDataString
                                    optoutMail.m_SourceCode = DirectCast(email, ISmtpMail).GetSmtpData
                                End If
                                optoutMail.Date = email.Date
                                optoutMail.InReplyTo = email.InReplyTo
                                optoutMail.Subject = email.Subject

                                Dim isOptoutMail As Boolean
                                Dim emailAddress As String
                                ' The unsubscribe address is taken only from the subject, as in
                                ' UpdateOptOutList.
                                isOptoutMail = commonHandler.isUnsubscribMail(optoutMail.Subject)
                                If isOptoutMail Then
                                    emailAddress = commonHandler.GetUnsubscribAddressFromSubject(optoutMail.Subject)
                                End If
                                winSerOptOutListHandler = New WinSerOptOutHandler(m_MELRANIXSession, m_DBConn)
                                ' Saving to file and deleting happen only after the handler
                                ' reports success.
                                If winSerOptOutListHandler.UpdateOptOutLists(emailAddress, optoutMail, isOptoutMail) = True Then
                                    If isOptoutMail Then
                                        Dim filePath As String
                                        filePath = winSerOptOutListHandler.GetFilePathLocation(emailAddress)
                                        optoutMail.SaveToFile(filePath, False)
                                    End If
                                    ' Message numbers stay valid after a delete within the
                                    ' session, so the loop can keep counting up.
                                    pop3OptOut.DeleteMessage(emailNo)
                                End If

                            Catch ex As Lesnikowski.Mail.MailException
                                ' A parse failure is written to the console and only this message
                                ' is skipped.
                                Console.WriteLine(ex.Message)
                            End Try
                        Next
                    Catch ex As Lesnikowski.Client.ServerException
                        Console.WriteLine(ex.Message)
                    Finally
                        pop3OptOut.Close(False)
                    End Try
                Else
                    ' Falls back to the plain POP3Client when SSL is not selected.
                    If ConnectPOP3(pop3Address, pop3UserName, pop3Pwd, pop3PortNo) Then
                        Try
                            UpdateOptOutList()
                        Catch exp As Exception
                            Throw exp
                        End Try
                    End If
                End If
            End If
        Catch exp As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
            Throw exp
        End Try
        ' Runs only on the success path; the timer's Finally closes the session after a failure.
        DisposePOP3Service()

    End Sub

    ''' <summary>
    ''' Runs one full pass: opt-out mailbox, then bounce mailbox, then the timer is re-armed.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        ' A tick that arrives while a pass is running returns at once.
        If m_isRunning = True Then
            Exit Sub
        End If
        m_isRunning = True
        Try
            ' The timer is stopped during the pass so that slow mailboxes cannot queue further
            ' ticks.
            Timer1.Stop()
            GC.Collect()
            Try
                ' Both calls share one Try, so an exception from the opt-out pass skips the bounce
                ' pass for this tick.
                DoOptOutService()
                DoPOP3Service()
            Catch ex As Exception
                ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", ex)
            Finally
                ' Closes a POP3 session left open when either pass threw before its own
                ' DisposePOP3Service.
                If m_Connect = True Then
                    DisposePOP3Service()
                End If
            End Try

            ' No interval is set in InitializeComponent, so the first tick uses the timer's
            ' default of 100 ms; every later tick waits for this constant.
            Timer1.Interval = Infrastructure.InfConstant.MELRANIX_WIN_SERVICE_TIME_INTERVAL
            Timer1.Start()
        Catch exp As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOut.vb", exp)
        Finally
            ' Cleared in Finally so that a failed pass does not block all later ticks.
            m_isRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Attached in OnStart but does no work.
    ''' </summary>
    Protected Sub Timer1_Disposed(ByVal source As Object, ByVal e As System.EventArgs) Handles Timer1.Disposed

    End Sub

    ''' <summary>
    ''' On system shutdown only the database connection is closed; the timer is not stopped here.
    ''' </summary>
    Protected Overrides Sub OnShutdown()
        CloseDBConnection()
    End Sub
    ''' <summary>
    ''' Does nothing when no configuration read is in progress, because m_DBConn is cleared after
    ''' each one.
    ''' </summary>
    Private Sub CloseDBConnection()
        If Not m_DBConn Is Nothing Then
            m_DBConn.CloseConnection()
        End If
    End Sub

    ''' <summary>
    ''' Turns an attachment name into a new file path directly under the root of drive C, or returns
    ''' Nothing when no acceptable path can be made.
    ''' </summary>
    Private Shared Function GetAttachmentSavePath(ByVal fileName As String) As String
        ' GetFullPath makes the base folder match the form of the combined path, so the StartsWith
        ' test below compares like with like.
        Dim baseFolder As String = System.IO.Path.GetFullPath("c:\")
        If fileName Is Nothing Then
            Return Nothing
        End If
        ' Keeps only the part after the last \, / or : separator. For example,
        ' "..\docs/report.pdf" gives "report.pdf", so a name cannot point into another folder.
        Dim name As String = fileName.Substring(fileName.LastIndexOfAny(New Char() {"\"c, "/"c, ":"c}) + 1)
        ' Each character Windows rejects in a file name becomes "_", so "a?b.txt" becomes
        ' "a_b.txt".
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        name = name.Trim()
        ' Rejects names that are empty or made only of dots, such as "..", which would resolve to
        ' a folder rather than a file.
        If name.Length = 0 OrElse name.Trim("."c).Length = 0 Then
            Return Nothing
        End If
        ' The combined path is normalized again so that the check below tests the final location.
        Dim fullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseFolder, name))
        ' A file of that name that is already there is never overwritten.
        If Not fullPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) OrElse System.IO.File.Exists(fullPath) Then
            Return Nothing
        End If
        ' The result is a full path such as "c:\report.pdf".
        Return fullPath
    End Function
End Class
