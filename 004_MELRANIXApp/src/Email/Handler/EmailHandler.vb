' Holds everything needed to describe one outgoing mail message (sender, recipients, subject,
' body, attachments, format, priority, transfer encoding, character set and SMTP host credentials)
' behind paired Set and Get methods, and leaves the actual sending to an override of SendEmail.
' Values arrive through the setters or the six-argument constructor and leave through getters, a
' few of which turn enum choices into header strings or Encoding objects. Recipients can be kept
' either as one joined string or as separate ArrayLists; the two forms are stored independently
' and nothing in the class keeps them in step. The port is stored as text and only parsed when
' read.
Option Strict Off
Option Explicit On 
Imports System.Collections
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Net.Mail
Namespace Email.Handler
''' <summary>
''' Setters store values as given with no validation, and a later call simply overwrites the earlier
''' value.
''' </summary>
Public Class EmailHandler
    Private _From As String = ""
    Private _FromName As String = ""
    Private _To As String = ""
    Private _CC As String = ""
    Private _BCC As String = ""
    Private _ReplyTo As String = ""
    Private _ReplyToName As String = ""
    ''' <summary>
    ''' List fields start as Nothing rather than empty, so their getters return Nothing until a
    ''' setter runs and callers must check before iterating; _BCCList has no initializer but also
    ''' defaults to Nothing.
    ''' </summary>
    Private _ToList As ArrayList = Nothing
    Private _CCList As ArrayList = Nothing
    Private _ReplyToList As ArrayList = Nothing
    Private _BCCList As ArrayList
    Private _Subject As String = ""
    Private _Body As String = ""
    Private _Attachments As ArrayList = Nothing
    ''' <summary>
    ''' Unset enum fields hold their zero member: PlainText, Base64, Low, Defaults and, for
    ''' _SendType, BCC, so an untouched instance reports priority "5".
    ''' </summary>
    Private _Format As sendMessageFormat
    Private _Encoding As sendMessageEncoding
    Private _Priority As sendMessagePriority
    Private _CharSet As sendCharSet
    Private _HostName As String = ""
    Private _PortNo As String = ""
    Private _UserName As String = ""
    Private _Password As String = ""
    Private _BodyBackUp As String = ""
    Private _SendType As sendType

    ''' <summary>
    ''' Leaves every field at its default; with _PortNo still empty, GetPortNo falls back to 25.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New( _
        ByVal hostName As String, _
        ByVal portNo As Integer, _
        ByVal userName As String, _
        ByVal password As String, _
        ByVal charSet As sendCharSet, _
        ByVal encoding As sendMessageEncoding _
    )
        SetHostName(hostName)
        ' The Integer port is implicitly converted to text because SetPortNo takes a String
        ' (allowed under Option Strict Off), e.g. 587 is stored as "587" and GetPortNo parses it
        ' back to 587.
        SetPortNo(portNo)
        SetUserName(userName)
        SetPassword(password)
        SetCharSet(charSet)
        SetEncoding(encoding)
    End Sub
    Public Enum sendMessageFormat
        PlainText
        HTML
    End Enum
    Public Enum sendMessagePriority
        Low
        Normal
        High
    End Enum
    ''' <summary>
    ''' Lower header numbers mean higher priority: Low gives "5", Normal "3" and High "1".
    ''' </summary>
    Public Function GetMessagePriority() As String
        If (_Priority = sendMessagePriority.Low) Then
            GetMessagePriority = "5"
        ElseIf (_Priority = sendMessagePriority.Normal) Then
            GetMessagePriority = "3"
        ElseIf (_Priority = sendMessagePriority.High) Then
            GetMessagePriority = "1"
        End If
    End Function
    Public Sub SetMessagePriority(ByVal sendPriority As sendMessagePriority)
        _Priority = sendPriority
    End Sub
    Public Enum sendMessageEncoding
        Base64
        EightBit
        QuotedPrintable
        SevenBit
    End Enum

    ''' <summary>
    ''' Under VB conversion rules, CType of an enum to String goes through its underlying integer,
    ''' so the result is a digit string for the TransferEncoding value, not a name such as "Base64".
    ''' </summary>
    Public Function GetEncodingType() As String
        If (_Encoding = sendMessageEncoding.Base64) Then
            GetEncodingType = CType(System.Net.Mime.TransferEncoding.Base64, String)
        ElseIf (_Encoding = sendMessageEncoding.EightBit) Then
            GetEncodingType = CType(System.Net.Mime.TransferEncoding.EightBit, String)
        ElseIf (_Encoding = sendMessageEncoding.QuotedPrintable) Then
            GetEncodingType = CType(System.Net.Mime.TransferEncoding.QuotedPrintable, String)
        ElseIf (_Encoding = sendMessageEncoding.SevenBit) Then
            GetEncodingType = CType(System.Net.Mime.TransferEncoding.SevenBit, String)
        End If
    End Function

    Public Enum sendCharSet
        Defaults
        ASCII
        Big5
        GB2312
        UniCodes
        UTF7
        UTF8
    End Enum
    ''' <summary>
    ''' Defaults maps to Encoding.Default, which is the machine's ANSI code page on .NET
    ''' Framework, so output can differ between servers.
    ''' </summary>
    Public Function GetCharSetEncoding() As System.Text.Encoding
        ' Encoding names are looked up case-insensitively, so "AscII" resolves to ASCII, and
        ' "Unicode" gives UTF-16 little-endian.
        If _CharSet = sendCharSet.UTF7 Then
            GetCharSetEncoding = System.Text.Encoding.GetEncoding("UTF-7")
        ElseIf _CharSet = sendCharSet.UTF8 Then
            GetCharSetEncoding = System.Text.Encoding.GetEncoding("UTF-8")
        ElseIf _CharSet = sendCharSet.ASCII Then
            GetCharSetEncoding = System.Text.Encoding.GetEncoding("AscII")
        ElseIf _CharSet = sendCharSet.UniCodes Then
            GetCharSetEncoding = System.Text.Encoding.GetEncoding("Unicode")
        ElseIf _CharSet = sendCharSet.Big5 Then
            GetCharSetEncoding = System.Text.Encoding.GetEncoding("Big5")
        ElseIf _CharSet = sendCharSet.GB2312 Then
            GetCharSetEncoding = System.Text.Encoding.GetEncoding("GB2312")
        ElseIf _CharSet = sendCharSet.Defaults Then
            GetCharSetEncoding = System.Text.Encoding.Default
        End If
    End Function

    Public Sub SetCC(ByVal sendCC As String)
        _CC = sendCC
    End Sub
    Public Sub SetCC(ByVal sendCC As ArrayList)
        ' Every list element must be a String or ToArray throws, and a Nothing list throws as
        ' well; for example two entries A and B become "A; B", and an empty list gives "". _CCList
        ' is not touched.
        _CC = String.Join("; ", CType(sendCC.ToArray(GetType(String)), String()))
    End Sub
    Public Sub SetFrom(ByVal sendFrom As String)
        _From = sendFrom
    End Sub

    Public Sub SetFromName(ByVal sendFromName As String)
        _FromName = sendFromName
    End Sub

    Public Sub SetTo(ByVal sendTo As String)
        _To = sendTo
    End Sub

    ''' <summary>
    ''' Keeps the caller's list reference, not a copy, so later changes to that list are seen here
    ''' too.
    ''' </summary>
    Public Sub SetToList(ByVal sendToList As ArrayList)
        _ToList = sendToList
    End Sub

    Public Sub SetCCList(ByVal ccList As ArrayList)
        _CCList = ccList
    End Sub

    Public Sub SetReplyToList(ByVal replyToList As ArrayList)
        _ReplyToList = replyToList
    End Sub

    Public Sub SetSubject(ByVal sendSubject As String)
        _Subject = sendSubject
    End Sub
    Public Sub SetAttachments(ByVal attachments As ArrayList)
        _Attachments = attachments
    End Sub
    Public Sub SetBody(ByVal sendbody As String)
        _Body = sendbody
    End Sub
    Public Sub SetBCC(ByVal sendBCC As String)
        _BCC = sendBCC
    End Sub

    Public Sub SetBCC(ByVal sendBCC As ArrayList)
        ' Same joining rule as SetCC: elements become one "; "-separated string and _BCCList stays
        ' as it was.
        _BCC = String.Join("; ", CType(sendBCC.ToArray(GetType(String)), String()))
    End Sub
    Public Sub SetBCCList(ByVal sendBCCList As ArrayList)
        _BCCList = sendBCCList
    End Sub
    Public Sub SetCharSet(ByVal sendCharSets As sendCharSet)
        _CharSet = sendCharSets
    End Sub
    Public Sub SetSendType(ByVal send_Type As sendType)
        _SendType = send_Type
    End Sub
    Public Sub SetFormat(ByVal sendFormat As sendMessageFormat)
        _Format = sendFormat
    End Sub
    Public Sub SetEncoding(ByVal sendEncode As sendMessageEncoding)
        _Encoding = sendEncode
    End Sub
    ''' <summary>
    ''' Declared as a Function with no return type, so under Option Strict Off it returns Object,
    ''' and since nothing is assigned the value is always Nothing; the same holds for the other Set
    ''' functions below.
    ''' </summary>
    Public Function SetHostName(ByVal hostName As String)
        _HostName = hostName
    End Function
    Public Function SetPortNo(ByVal portNo As String)
        _PortNo = portNo
    End Function
    Public Function SetUserName(ByVal userName As String)
        _UserName = userName
    End Function
    Public Function SetPassword(ByVal password As String)
        _Password = password
    End Function
    Public Function SetReplyTo(ByVal replyTo As String)
        _ReplyTo = replyTo
    End Function
    Public Sub SetReplyToName(ByVal replyToName As String)
        _ReplyToName = replyToName
    End Sub
    Public Function SetBodyBackUp(ByVal bodyBackUp As String)
        _BodyBackUp = bodyBackUp
    End Function
    Public Function GetCC() As String
        GetCC = _CC
    End Function
    Public Function GetReplyTo() As String
        GetReplyTo = _ReplyTo
    End Function
    Public Function GetReplyToName() As String
        GetReplyToName = _ReplyToName
    End Function
    Public Function GetReplyToString() As String
        ' Builds "Name <address>" from the two reply-to fields, e.g. name Sales and address A give
        ' "Sales <A>"; an empty name still leaves a leading space before the angle bracket.
        GetReplyToString = GetReplyToName() & " <" & GetReplyTo() & ">"
    End Function

    Public Function GetFrom() As String
        GetFrom = _From
    End Function

    Public Function GetFromName() As String
        GetFromName = _FromName
    End Function
    Public Function GetTo() As String
        GetTo = _To
    End Function
    Public Function GetSubject() As String
        GetSubject = _Subject
    End Function
    Public Function GetBody() As String
        GetBody = _Body
    End Function
    Public Function GetBCC() As String
        GetBCC = _BCC
    End Function
    Public Function GetAttachments() As ArrayList
        GetAttachments = _Attachments
    End Function
    Public Function GetFormat() As sendMessageFormat
        GetFormat = _Format
    End Function
    Public Function GetHostName() As String
        GetHostName = _HostName
    End Function
    ''' <summary>
    ''' Any parse failure, whether from empty text, letters or a number too large for Integer,
    ''' returns the SMTP default 25; surrounding spaces are accepted, so " 587 " yields 587.
    ''' </summary>
    Public Function GetPortNo() As Integer
        Try
            GetPortNo = Integer.Parse(_PortNo)
        Catch ex As Exception
            GetPortNo = 25
        End Try
    End Function
    Public Function GetUserName() As String
        GetUserName = _UserName
    End Function
    Public Function GetPassword() As String
        GetPassword = _Password
    End Function
    Public Function GetBCCList() As ArrayList
        GetBCCList = _BCCList
    End Function
    Public Enum sendType
        BCC
        MailMerge
    End Enum
    Public Function GetSendType() As sendType
        GetSendType = _SendType
    End Function
    Public Function GetBodyBackUp() As String
        GetBodyBackUp = _BodyBackUp
    End Function

    Public Function GetToList() As ArrayList
        GetToList = _ToList
    End Function

    Public Function GetCCList() As ArrayList
        GetCCList = _CCList
    End Function

    Public Function GetReplyToList() As ArrayList
        GetReplyToList = _ReplyToList
    End Function

    ''' <summary>
    ''' On this class the method has no body and returns Nothing; sending happens only where a
    ''' derived class overrides it and reads the settings back through the getters above.
    ''' </summary>
    Public Overridable Function SendEmail()
        'This subroutine not defined in abstract class.
    End Function
End Class
End Namespace
