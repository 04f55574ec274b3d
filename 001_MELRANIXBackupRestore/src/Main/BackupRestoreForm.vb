' Backs up, restores and compacts the database file PR-MMM.dbm, which sits one folder above the
' application path. The backup, restore and compact handlers run the same frame. They skip the
' work if PrevInstance finds a blocking process, stop "PR-MMM Service" if it is installed, and run
' the operation. Then, in Finally, they restart the service, refresh the size label and show the
' collected MessageList. Backups go to Backup\ as timestamp-named .bak files, each recorded in a
' table through BackupRestoreHandler. Restore takes the newest recorded name, which
' DoEnquiryQueryAction leaves in m_BackupName; restore and compact copy the live file into Temp\
' first so it can be put back after a failure.
Imports System.Text
Imports MELRANIX.BackupRestore.Common.Message
Imports MELRANIX.BackupRestore.Base
Imports Infrastructure
Imports MELRANIX.BackupRestore.CommonObject
Imports System.ComponentModel
Imports System.Resources
Imports MELRANIX.BackupRestore.Resource
Imports MELRANIX.App.BackupRestore.Handler
Imports MELRANIX.App.BackupRestore.Entity
Imports Infrastructure.Web.UI
Imports Infrastructure.Application
Imports JRO

Namespace Main
Public Class BackupRestoreForm
    Inherits BaseForm

    ''' <summary>
    ''' Name of the newest recorded backup, set only by DoEnquiryQueryAction and only when the table
    ''' has a row. RestoreProcess treats an empty value as "no backup recorded".
    ''' </summary>
    Private m_BackupName As String = ""
    ' Set once this restore or compact has copied the live database whole to Temp; only then is
    ' that copy put back over the live database after a failure.
    Private m_LiveDbCopied As Boolean
    ''' <summary>
    ''' Looks up this form's label texts by key in the MELRANIX.BackupRestore.MainLabel resources of
    ''' this assembly; InitLabel is its only reader.
    ''' </summary>
    Private m_MainFormLabel As ResourceManager = New ResourceManager("MELRANIX.BackupRestore.MainLabel", GetType(BackupRestoreForm).Assembly)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Entry point; the form runs on a single-threaded apartment thread, as Windows Forms requires.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New BackupRestoreForm)
    End Sub

#Region " Event Handler "

    ''' <summary>
    ''' Labels are filled before DoEnquiryQueryAction, so a failing query still leaves captions and
    ''' the database size on screen.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
            InitLabel()
            DoEnquiryQueryAction()
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            ' In Finally, so information message 103 is shown after every load, including one
            ' whose exception was already shown above.
            MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Information, _
            MessageHelper.GetMessageText(103))
        End Try
    End Sub

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Shows the live database file's size as FileSystemUtility formats it. Each operation handler
    ''' calls this again in its Finally, so the label reflects a restore or compact even when it
    ''' failed.
    ''' </summary>
    Private Sub GetDBFileSize()
        Dim utility As New FileSystemUtility
        Dim appPath As String = utility.GetAppPath()
        Dim sourceFile As String = appPath & "..\PR-MMM.dbm"
        LblShowDBSize.Text = utility.GetFileSize(sourceFile)
    End Sub

    Private Sub InitLabel()
        Me.Text = m_MainFormLabel.GetString("LblBackupRestore")
        Me.LblBackUpFileName.Text = m_MainFormLabel.GetString("LblBackUpFileName")
        Me.LblLastCreateDateTime.Text = m_MainFormLabel.GetString("LblLastCreateDateTime")
        Me.CmdBackup.Text = m_MainFormLabel.GetString("CmdBackUp")
        Me.CmdRestore.Text = m_MainFormLabel.GetString("CmdRestore")
        Me.CmdClose.Text = m_CommonLabel.GetString("LblClose")
        Me.CmdCompact.Text = m_MainFormLabel.GetString("CmdCompact")
        Me.LblDBSize.Text = m_MainFormLabel.GetString("LblDBSize")
        ' The size is read at load time, after the captions are set.
        GetDBFileSize()
    End Sub

    ''' <summary>
    ''' Nothing happens unless the user confirms message 113. The service is stopped before
    ''' BackupProcess copies the file.
    ''' </summary>
    Private Sub CmdBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBackup.Click
        Dim msgList As New MessageList
        Dim IsSuccess As Boolean = False
        If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(113), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
            Try
                Me.Cursor = Cursors.WaitCursor
                If Not PrevInstance(msgList) Then
                    If StopService(msgList) Then
                        If BackupProcess(msgList) Then
                            IsSuccess = True
                            msgList.AddMessage(MessageHelper.GetMessageText(104))
                            DoEnquiryQueryAction()
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageHelper.AddMessageListWithLog(ex, Me.Name, ex.Message, msgList)
            Finally
                Try
                    ' Runs even when PrevInstance or StopService stopped the chain; StartService
                    ' only starts a service that is installed and not Running, so an untouched
                    ' service is left as it was.
                    StartService(msgList)
                Catch ex As Exception
                    MessageHelper.AddMessageListWithLog(ex, Me.Name, ex.Message, msgList)
                End Try
                GetDBFileSize()
                If Not msgList.IsEmpty Then
                    ' Success styling only when BackupProcess returned True; every other path
                    ' shows its collected messages as an alert. An empty list shows nothing, as
                    ' when the new name was already recorded.
                    MessageHelper.ShowMsg(IIf(IsSuccess, ScreenMessage.ScreenMessageType.Success, ScreenMessage.ScreenMessageType.Alert), msgList)
                End If
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CmdRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRestore.Click
        Dim IsSuccess As Boolean = False
        Dim msgList As New MessageList
        If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(112), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
            ' Reset per restore so a copy flag left by an earlier restore or compact cannot
            ' trigger a rollback here.
            m_LiveDbCopied = False
            Try
                Me.Cursor = Cursors.WaitCursor
                If Not PrevInstance(msgList) Then
                    If StopService(msgList) Then
                        If RestoreProcess(msgList) Then
                            IsSuccess = True
                            msgList.AddMessage(MessageHelper.GetMessageText(105))
                            DoEnquiryQueryAction()
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageHelper.AddMessageListWithLog(ex, Me.Name, ex.Message, msgList)
                ' An exception once this restore's Temp copy is made copies it back over the live
                ' database.
                Try
                    If m_LiveDbCopied Then RollBackProcess(msgList)
                Catch ex1 As Exception
                    MessageHelper.AddMessageListWithLog(ex1, Me.Name, ex1.Message, msgList)
                End Try
            Finally
                Try
                    ' The Temp copy is deleted only once the service is running again; if
                    ' StartService fails, the copy stays in Temp\ for a later rollback.
                    If StartService(msgList) Then
                        DeleteTempFile()
                    End If
                Catch ex As Exception
                    MessageHelper.AddMessageListWithLog(ex, Me.Name, ex.Message, msgList)
                End Try
                GetDBFileSize()
                If Not msgList.IsEmpty Then
                    MessageHelper.ShowMsg(IIf(IsSuccess, ScreenMessage.ScreenMessageType.Success, ScreenMessage.ScreenMessageType.Alert), msgList)
                End If
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    'rollback process
    Private Function RollBackProcess(ByRef msgList As MessageList) As Boolean
        ' Copies Temp\PR-MMM.dbm, the copy RestoreProcess made, back over the live file. A failed
        ' copy adds message 111 and returns False. The Temp copy is left for DeleteTempFile.
        Dim tempCopyFile As String = ""
        Dim destinationFileName As String = ""
        Dim appPath As String = ""
        Try
            Dim utility As New FileSystemUtility
            appPath = utility.GetAppPath()
            tempCopyFile = appPath & "..\Temp\" & "PR-MMM.dbm"
            destinationFileName = appPath & "..\PR-MMM.dbm"
            If utility.CopyFile(tempCopyFile, destinationFileName) Then
                Return True
            Else
                msgList.AddMessage(MessageHelper.GetMessageText(111))
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Records a backup file name with its creation time inside a transaction. It returns True only
    ''' when the name was not yet in the table and the save committed.
    ''' </summary>
    Private Function UpdateBackupDB(ByVal backupName As String, ByVal dttm As Date) As Boolean
        Dim IsSuccess As Boolean = False
        Dim handler As New BackupRestoreHandler(m_MELRANIXSession)
        Dim appTx As AppTransaction = handler.Transaction
        appTx.BeginTrans()
        handler.Transaction = appTx
        Try
            Dim backupRecord As New BackupRestoreRO
            backupRecord.FLD_BACKUP_NAME = backupName
            ' A name already present returns False without saving; BackupProcess then deletes the
            ' file it just made.
            If Not handler.KeyExist(backupRecord) Then
                backupRecord.FLD_LAST_MODIFY_DTTM = dttm
                handler.Save(backupRecord)
                appTx.CommitTrans()
                IsSuccess = True
            End If
        Catch ex As Exception
            handler.Transaction.RollbackTrans()
            Throw ex
        Finally
            ' Runs on success, duplicate and failure alike, so the handler is always released.
            handler.Remove()
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Deletes the oldest backups until at most InfConstant.DB_MAX_BACKUP .bak files remain in
    ''' Backup\. The folder is listed again on each pass, so every deletion is seen by the count.
    ''' </summary>
    Private Sub DeleteEarliestFile()
        Dim sFileName As String
        Dim i As Integer
        Dim nEarliestDTTM As Long = 0
        Dim appPath As String = ""
        Dim utility As New FileSystemUtility
        appPath = utility.GetAppPath()
        While utility.GetFileList(appPath & "..\Backup\", "*.bak").Length > InfConstant.DB_MAX_BACKUP
            For i = 0 To utility.GetFileList(appPath & "..\Backup\", "*.bak").Length - 1
                sFileName = System.IO.Path.GetFileNameWithoutExtension(utility.GetFileList(appPath & "..\Backup\", "*.bak")(i))
                ' Only all-digit names take part. Because names are fixed-width digit timestamps,
                ' the smallest number is the oldest file. The ElseIf compares the name string with
                ' a Long, which Visual Basic does numerically.
                If IsNumeric(sFileName) Then
                    If nEarliestDTTM = 0 Then
                        nEarliestDTTM = CLng(sFileName)
                    ElseIf sFileName < nEarliestDTTM Then
                        nEarliestDTTM = CLng(sFileName)
                    End If
                End If
            Next
            ' The earliest value is reset after each deletion so the next pass searches the
            ' remaining files from scratch.
            utility.DeleteFile(appPath & "..\Backup\" & CStr(nEarliestDTTM) & ".bak")
            nEarliestDTTM = 0
        End While
    End Sub

    Private Function BackupProcess(ByRef msgList As MessageList) As Boolean
        Dim IsSuccess As Boolean = False
        Dim utility As FileSystemUtility
        Dim sCreateTime As String = ""
        ' One timestamp is used for both the file name and the recorded time, so the file and its
        ' table row always agree.
        Dim dttm As Date = SystemUtility.GetSystemDateTime
        While sCreateTime = ""
            sCreateTime = GetCurrentDateTime(dttm)
        End While
        Dim sourceFile As String = ""
        Dim destinationFileName As String = ""
        Dim appPath As String = ""
        utility = New FileSystemUtility
        appPath = utility.GetAppPath()
        sourceFile = appPath & "..\PR-MMM.dbm"
        ' Backup\<yyyyMMddHHmmss>.bak, a name DeleteEarliestFile can order numerically.
        destinationFileName = appPath & "..\Backup\" & sCreateTime & ".bak"
        Try
            utility.CreateDirectory(appPath & "..\Backup\")
            If utility.CopyFile(sourceFile, destinationFileName) Then
                ' The copy is kept only if its row was saved. Trimming old backups happens after
                ' that, so a failed record never costs an old file.
                If Not UpdateBackupDB(sCreateTime + ".bak", dttm) Then
                    utility.DeleteFile(destinationFileName)
                Else
                    IsSuccess = True
                    DeleteEarliestFile()
                End If
            Else
                msgList.AddMessage(MessageHelper.GetMessageText(108))
            End If
        Catch ex As Exception
            ' Removes a partial or unrecorded copy before rethrowing; a recorded backup stays. The
            ' caller's Finally still restarts the service.
            If Not IsSuccess Then utility.DeleteFile(destinationFileName)
            Throw ex
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Pads each part to two digits (month 3 gives "03", minute 5 gives "05"), so every name has 14
    ''' digits and numeric order matches time order.
    ''' </summary>
    Private Function GetCurrentDateTime(ByVal dttm As Date) As String
        Return dttm.Year & Format(dttm.Month, "00") & Format(dttm.Day, "00") & Format(dttm.Hour, "00") & Format(dttm.Minute, "00") & Format(dttm.Second, "00")
    End Function

    Private Function RestoreProcess(ByRef msgList As MessageList) As Boolean
        Dim IsSuccess As Boolean = False
        Dim tempFileName As String = ""
        Dim sourceFile As String = ""
        Dim RestoreFile As String = ""
        Dim tempCopyFile As String = ""
        Dim utility As New FileSystemUtility
        Dim appPath As String = utility.GetAppPath()
        sourceFile = appPath & "..\PR-MMM.dbm"
        tempCopyFile = appPath & "..\Temp\" & "PR-MMM.dbm"
        Try
            utility.CreateDirectory(appPath & "..\Temp\")
            ' The live file is copied to Temp\ before anything is overwritten; if that copy fails,
            ' message 109 is added and nothing else runs.
            If utility.CopyFile(sourceFile, tempCopyFile) Then
                m_LiveDbCopied = True
                ' Re-reads the table so m_BackupName names the newest recorded backup at the
                ' moment of restoring.
                DoEnquiryQueryAction()
                RestoreFile = appPath & "..\Backup\" & m_BackupName
                ' Messages 118 (no name) and 114 (file missing) are shown at once rather than
                ' added to msgList. The live file has not been touched at this point.
                If m_BackupName <> "" Then
                    If Not System.IO.File.Exists(RestoreFile) Then
                        MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Alert, MessageHelper.GetMessageText(114))
                        Return False
                    End If
                Else
                    MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Alert, MessageHelper.GetMessageText(118))
                    Return False
                End If

                If utility.CopyFile(RestoreFile, sourceFile) Then
                    ' A successful restore deletes the backup file it used from Backup\.
                    utility.DeleteFile(RestoreFile)
                    IsSuccess = True
                Else
                    msgList.AddMessage(MessageHelper.GetMessageText(110))
                    RollBackProcess(msgList)
                End If
            Else
                msgList.AddMessage(MessageHelper.GetMessageText(109))
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return IsSuccess
    End Function

    ''' <summary>
    ''' Removes the restore's Temp copy; the handler calls it only after the service is running
    ''' again.
    ''' </summary>
    Private Sub DeleteTempFile()
        Try
            Dim utility As New FileSystemUtility
            utility.DeleteFile(utility.GetAppPath() & "..\Temp\" & "PR-MMM.dbm")
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Any process named "Pop Right", or a Mono process running the main program's
    ''' MELRANIX.WinsForm.exe, blocks all three operations. Errors while listing processes count
    ''' as not running.
    ''' </summary>
    Private Function PrevInstance(ByRef msgList As MessageList) As Boolean
        Try
            Dim proc As System.Diagnostics.Process
            ' A True result means another instance blocks the operation; message 103 goes to
            ' msgList so the handler's Finally shows it.
            Dim processes() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcesses
            For Each proc In processes
                If proc.ProcessName = "Pop Right" OrElse RunsModule(proc, "MELRANIX.WinsForm.exe") Then
                    msgList.AddMessage(MessageHelper.GetMessageText(103))
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Under Mono every managed program's process is named after Mono itself; the program's
    ''' assembly is one of the process's modules. A process whose modules cannot be read does not
    ''' run it.
    ''' </summary>
    Private Function RunsModule(ByVal proc As System.Diagnostics.Process, ByVal moduleName As String) As Boolean
        Try
            For Each m As System.Diagnostics.ProcessModule In proc.Modules
                ' Exact, case-sensitive comparison of each module's file name.
                If m.ModuleName = moduleName Then Return True
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    Protected Function StartService(ByRef msgList As MessageList) As Boolean
        ' With no installed service, there is nothing to start and the caller carries on as if it
        ' succeeded.
        If Not Me.IsServiceExisted Then Return True
        Try
            Dim sc As New ServiceProcess.ServiceController("PR-MMM Service")
            If Not IsNothing(sc) AndAlso sc.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                sc.Start()
                Dim tStartTime As Date = Date.Now
                ' Polls every 2 seconds until Running or the wait time has passed. With a wait
                ' time of 10, checks happen at about 0, 2, 4, 6, 8 and 10 seconds elapsed, so six
                ' sleeps at most.
                While Date.Now.Subtract(tStartTime).TotalSeconds <= InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME
                    sc.Refresh()
                    Threading.Thread.Sleep(2000)
                    If sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        Exit While
                    End If
                End While
                ' A final refresh catches a service that reached Running during the last sleep;
                ' anything else adds message 107 and returns False.
                sc.Refresh()
                If sc.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                    msgList.AddMessage(MessageHelper.GetMessageText(107))
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Mono's ServiceController has no service list (NotImplementedException): there no service
    ''' counts as installed.
    ''' </summary>
    Private Function IsServiceExisted() As Boolean
        Dim sc() As ServiceProcess.ServiceController
        Try
            sc = ServiceProcess.ServiceController.GetServices()
        Catch ex As NotImplementedException
            Return False
        End Try
        ' Matches on the same exact service name that StartService and StopService control.
        For Each ctrl As ServiceProcess.ServiceController In sc
            If ctrl.ServiceName = "PR-MMM Service" Then Return True
        Next
        Return False
    End Function

    Protected Function StopService(ByRef msgList As MessageList) As Boolean
        If Not Me.IsServiceExisted Then Return True
        Try
            Dim sc As New ServiceProcess.ServiceController("PR-MMM Service")
            ' Only a Running service is stopped; a service in any other state counts as already
            ' stopped and returns True.
            If Not IsNothing(sc) AndAlso sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                sc.Stop()
                Dim tStartTime As Date = Date.Now
                While Date.Now.Subtract(tStartTime).TotalSeconds <= InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME
                    sc.Refresh()
                    Threading.Thread.Sleep(2000)
                    If sc.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        Exit While
                    End If
                End While
                sc.Refresh()
                ' Still not Stopped after the wait adds message 106, so the caller skips the
                ' operation.
                If sc.Status <> ServiceProcess.ServiceControllerStatus.Stopped Then
                    msgList.AddMessage(MessageHelper.GetMessageText(106))
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Exposes the same wait time the start and stop polling loops read directly.
    ''' </summary>
    Protected ReadOnly Property ServiceWaitTime() As Integer
        Get
            Return InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME
        End Get
    End Property

    Protected Sub DoEnquiryQueryAction()
        Dim bkDB As New BackupRestoreHandler(MELRANIXSession)
        Dim bkup As New BackupRestoreRO
        Try
            ' An empty search record with descending last_modify_dttm puts the newest backup
            ' first; column 0 is its name and column 1 its time.
            Dim dtBack As DataTable = bkDB.Search(bkup, "last_modify_dttm desc")
            If dtBack.Rows.Count > 0 Then
                m_BackupName = dtBack.Rows(0)(0).ToString()
                LblShowBackupName.Text = dtBack.Rows(0)(0).ToString()
                LblShowCreatedTime.Text = Formatter.ToDispDateTime(dtBack.Rows(0)(1).ToString())
            ElseIf dtBack.Rows.Count = 0 Then
                ' With no rows, the labels are cleared while m_BackupName keeps whatever it held
                ' before.
                LblShowBackupName.Text = ""
                LblShowCreatedTime.Text = ""
            End If
        Catch ex As Exception
            Throw ex
        Finally
            bkDB.Remove()
        End Try
    End Sub

#End Region

#Region "Compact DB"
    Private Sub CompactDBProcess(ByRef msgList As MessageList)
        ' The confirmation for message 116 is asked here, after the service has already been
        ' stopped; the handler's Finally restarts it whether the user answers Yes or No.
        If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(116), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
            Dim compact_path As String
            Dim jetEngine As JRO.JetEngine = New JRO.JetEngineClass
            Dim utility As New FileSystemUtility
            Dim appPath As String = utility.GetAppPath()
            Dim sourceFile As String = appPath & "..\PR-MMM.dbm"
            ' Compact.dbm is the pre-compact copy of the live file. Temp\PR-MMM.dbm below is the
            ' compaction target, the same path RestoreProcess uses for its rollback copy.
            Dim tempFile As String = appPath & "..\Temp\" & "Compact.dbm"

            compact_path = appPath & "..\Temp\" & "PR-MMM.dbm"
            Try
                utility.CreateDirectory(appPath & "..\Temp\")
                m_LiveDbCopied = utility.CopyFile(sourceFile, tempFile)
                ' JRO's CompactDatabase writes a new file and fails if the target exists, so any
                ' earlier file at that path is removed first.
                utility.DeleteFile(compact_path)
                ' The source opens with the configured provider; only the target string adds an
                ' engine type, which sets the format of the compacted file.
                jetEngine.CompactDatabase(GetConnectionString(sourceFile, False), GetConnectionString(compact_path, True))
                ' A successful copy-back removes both Temp files and adds message 115.
                If utility.CopyFile(compact_path, sourceFile) Then
                    utility.DeleteFile(compact_path)
                    utility.DeleteFile(tempFile)
                    msgList.AddMessage(MessageHelper.GetMessageText(115))
                Else
                    ' If the compacted file cannot be copied back, the pre-compact copy is copied
                    ' over the live file instead. It is deleted only when that copy worked, and
                    ' message 117 is added either way.
                    If utility.CopyFile(tempFile, sourceFile) Then
                        utility.DeleteFile(tempFile)
                    End If
                    msgList.AddMessage(MessageHelper.GetMessageText(117))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies Temp\Compact.dbm back over the live file; the copy is deleted only if that worked, so
    ''' it is never lost on a failed copy.
    ''' </summary>
    Private Sub RestoreCompactFile()
        Dim utility As New FileSystemUtility
        Dim appPath As String = utility.GetAppPath()
        Dim sourceFile As String = appPath & "..\PR-MMM.dbm"
        Dim tempFile As String = appPath & "..\Temp\" & "Compact.dbm"
        If utility.CopyFile(tempFile, sourceFile) Then
            utility.DeleteFile(tempFile)
        End If
    End Sub

    Private Sub CmdCompact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCompact.Click
        Dim bSuccess As Boolean = False
        Dim msgList As New MessageList
        m_LiveDbCopied = False
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not PrevInstance(msgList) Then
                If StopService(msgList) Then
                    ' Unlike backup and restore, the compact path reports success whenever
                    ' CompactDBProcess returns without an exception, including when the user
                    ' declined or the copy-back failed.
                    CompactDBProcess(msgList)
                    bSuccess = True
                End If
            End If
        Catch ex As Exception
            msgList.AddMessage(ex.Message)
            ' Puts this compact's pre-compact copy back after an exception that came once it was
            ' made.
            If m_LiveDbCopied Then RestoreCompactFile()
        Finally
            Try
                StartService(msgList)
            Catch ex As Exception
                MessageHelper.AddMessageListWithLog(ex, Me.Name, ex.Message, msgList)
            End Try
            GetDBFileSize()
            If Not msgList.IsEmpty Then
                MessageHelper.ShowMsg(IIf(bSuccess, ScreenMessage.ScreenMessageType.Success, ScreenMessage.ScreenMessageType.Alert), msgList)
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Function GetConnectionString(ByVal source As String, ByVal isCompact As Boolean) As String
        Dim connectionString As StringBuilder = New StringBuilder
        Dim fileSysUtil As New FileSystemUtility
        connectionString.Append("Provider=")
        connectionString.Append(Infrastructure.Resource.ConfigManager.GetConfig("DB_PROVIDER"))
        connectionString.Append(";Data Source=")
        connectionString.Append(source)
        connectionString.Append(";User ID=")
        connectionString.Append("")
        connectionString.Append(";Jet OLEDB:Database Password=")
        connectionString.Append("<db-password>")
        ' The engine type is added only for the compaction target, so the source string stays a
        ' plain open of the existing file.
        If isCompact Then
            connectionString.Append(";Jet OLEDB:Engine Type=5")
        End If
        Return connectionString.ToString
    End Function

#End Region

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
