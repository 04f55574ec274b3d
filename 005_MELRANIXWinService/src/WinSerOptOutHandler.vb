Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.WinService.Common
Imports MELRANIX.WinService.Common.Mail
Imports Infrastructure
Imports Infrastructure.Application
Imports Infrastructure.Data
Imports Infrastructure.File
Imports Infrastructure.Logging
Imports Infrastructure.Resource
Imports Infrastructure.StringUtility
Imports Infrastructure.Db

Public Class WinSerOptOutHandler
    Private m_MELRANIXSession As MELRANIXSession
    Private m_DBConn As DbConn

    Public Sub New(ByVal m_MELRANIXSession As MELRANIXSession, ByRef dbConn As DbConn)
        Me.m_MELRANIXSession = m_MELRANIXSession
        Me.m_DBConn = dbConn
    End Sub

    ''' <summary>
    ''' Returns False instead of throwing when anything fails, after logging it and rolling
    ''' back.
    ''' </summary>
    Public Function UpdateOptOutLists(ByVal emailValue As String, ByVal emailSource As EMail, ByVal isOptOut As Boolean) As Boolean
        Dim bResult As Boolean = False
        Dim optoutHandler As New OptOutHandler(m_MELRANIXSession)
        Dim tran As AppTransaction = optoutHandler.Transaction

        tran.BeginTrans()
        optoutHandler.Transaction = tran

        Try
            m_DBConn = tran.GetDbConn
            If isOptOut Then
                Dim optOutTO As OptOutTO = AddOptOutListTO(emailValue)
                optoutHandler.SaveDetail(optOutTO)
            Else
                Dim sequenceCatalog As New SequenceCatalog(m_MELRANIXSession)
                sequenceCatalog.Transaction = tran
                Dim optOutUndeteminelistRO As New OptOutUndetermineListRO

                Dim ID As String

                ID = sequenceCatalog.GetNextValue(OptOutUndetermineListRO.RUNTYPE_UNDETERMINE_ID).ToString
                Dim utility As New FileSystemUtility
                ' Pads the sequence value to ten digits, e.g. 42 becomes "0000000042", which
                ' also names the saved message file.
                ID = Format(Long.Parse(ID), "0000000000")
                optOutUndeteminelistRO.FLD_EMAIL_CONTENT = emailSource.Body
                optOutUndeteminelistRO.FLD_EMAIL_SENT_FROM = emailSource.From
                optOutUndeteminelistRO.FLD_EMAIL_SUBJECT = emailSource.Subject
                optOutUndeteminelistRO.FLD_EMAIL_ID = ID

                optOutUndeteminelistRO.Modify()
                optoutHandler.Save(optOutUndeteminelistRO)
                sequenceCatalog.Remove()

                Dim NewFile As String
                Dim FileName As String

                NewFile = utility.GetAppPath() & "..\OptOut_Undetermine\"
                utility.CreateDirectory(NewFile)
                FileName = optOutUndeteminelistRO.FLD_EMAIL_ID & ".eml"
                NewFile = NewFile & FileName

                ' The file is written before the commit, so a failed write also rolls back the
                ' stored row.
                emailSource.SaveToFile(NewFile, False)
            End If

            optoutHandler.Transaction.CommitTrans()
            bResult = True
        Catch ex As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOutHandler.vb", ex)
            optoutHandler.Transaction.RollbackTrans()
        Finally
            optoutHandler.Remove()
            m_DBConn = Nothing
        End Try
        Return bResult
    End Function

    Private Function AddOptOutListTO(ByVal emailValue As String) As OptOutTO
        Dim optoutHandler As OptOutHandler = Nothing
        Dim optOutTO As New OptOutTO
        Dim systemDate As Date = SystemUtility.GetSystemDateTime
        Dim iOptOutType As Object = Infrastructure.InfConstant.OPTOUT_TYPE_BY_APPLICATION

        Try
            optoutHandler = New OptOutHandler(m_MELRANIXSession)

            Dim optOutRO As New OptOutRO
            optOutRO.FLD_EMAIL = emailValue
            ' An existing address is loaded first so its other fields are kept; only the type
            ' and timestamp change.
            If optoutHandler.KeyExist(optOutRO) Then
                optOutRO = optoutHandler.FindByPrimaryKey(optOutRO)
                If Not optOutRO Is Nothing Then
                    optOutRO.FLD_OPT_OUT_TYPE = CStr(iOptOutType)
                    optOutRO.FLD_LAST_MODIFY_DTTM = systemDate
                    optOutRO.Modify()
                End If
            Else
                optOutRO.FLD_OPT_OUT_TYPE = CStr(iOptOutType)
                optOutRO.FLD_LAST_MODIFY_DTTM = systemDate
            End If
            optOutTO.AddRecord(optOutRO)
        Catch ex As Exception
            ExceptionLogger.WinServiceLogError("WinSerOptOutHandler.vb", ex)
            ' Rethrown so the caller rolls back its transaction.
            Throw ex
        Finally
            optoutHandler.Remove()
        End Try
        Return optOutTO
    End Function

    ''' <summary>
    ''' Returns the next numbered .eml path inside the sender's own folder, creating the folder
    ''' if needed.
    ''' </summary>
    Public Function GetFilePathLocation(ByVal emailValue As String) As String
        Dim utility As New FileSystemUtility
        Dim location As String

        Dim baseFolder As String = System.IO.Path.GetFullPath(utility.GetAppPath() & "..\OptOut\")
        location = utility.GetAppPath() & "..\OptOut\" & emailValue & System.IO.Path.DirectorySeparatorChar
        Dim fullLocation As String = System.IO.Path.GetFullPath(location)
        ' Rejects any address that resolves outside the OptOut folder or to the folder itself,
        ' such as an empty value.
        If Not fullLocation.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) OrElse fullLocation.Length <= baseFolder.Length Then
            Throw New ArgumentException("The email value does not form a folder name inside the OptOut folder.", "emailValue")
        End If
        utility.CreateDirectory(location)
        Dim ListOfFile As String() = utility.GetFileList(location, ".eml", emailValue)
        Dim fileIDStr As String = GetFileID(ListOfFile, location, emailValue)

        GetFilePathLocation = location & emailValue & "_" & fileIDStr & ".eml"

    End Function

    ''' <summary>
    ''' Next archive number for a sender: each listed path is stripped of the folder, the
    ''' address, underscores and ".eml", and the rest must parse as a whole number. With files
    ''' ending _0000000003 and _0000000007 the result is "0000000008"; an empty list gives
    ''' "0000000001".
    ''' </summary>
    Private Function GetFileID(ByVal filePaths As String(), ByVal location As String, ByVal emailValue As String) As String
        Dim i As Integer
        Dim HighestID As Long = 0
        Dim ID As Long = 0
        Dim fileIDStr As String

        For i = 0 To filePaths.Length - 1
            fileIDStr = filePaths(i)
            fileIDStr = fileIDStr.Replace(location, "")
            fileIDStr = fileIDStr.Replace(emailValue, "")
            fileIDStr = fileIDStr.Replace("_", "")
            fileIDStr = fileIDStr.Replace(".eml", "")
            ID = Long.Parse(fileIDStr)
            If ID > HighestID Then
                HighestID = ID
            Else
                ' Keeps ID equal to the highest number seen so far, so the value after the
                ' loop is the maximum.
                ID = HighestID
            End If
        Next
        ID = ID + 1
        Return Format(ID, "0000000000")
    End Function

End Class
