' Writes plain-text log entries to a Log directory resolved from the application path, for both a
' desktop application and a Windows service. The public error and info methods build a header and
' pass it to the shared Log routine, which appends to one file per month. ExcelErrorLog archives
' any previous import-error CSV and starts a fresh one, and ShowExcelErrorLog passes that CSV's
' path to the file utility. Each call resolves the directory again and opens and closes its own
' writer, so no state is kept between calls. The writing methods return False only when a file
' operation throws.
Imports Infrastructure.Service

Namespace Logging

    Public Class ExceptionLogger
        ''' <summary>
        ''' Format for the timestamp that starts each entry built by Log.
        ''' </summary>
        Public Const STR_FMT_LOG_DTTM As String = "yyyy-MM-dd HH:mm:ss"
        Public Const STR_FMT_FILE_NAME As String = "yyyyMM"
        Public Const STR_MSGTYPE_INFO As String = "INFO"
        Public Const STR_MSGTYPE_WARNING As String = "WARNING"
        Public Const STR_MSGTYPE_ERROR As String = "ERROR"
        Public Const STR_APPTYPE_WINSERVICE As String = "Win Service"
        Public Const STR_APPTYPE_WINAPP As String = "Win App"
        ''' <summary>
        ''' Fixed name of the import-error CSV. ExcelErrorLog rewrites it, ShowExcelErrorLog opens
        ''' it, and its .csv extension is the part the archive rename replaces.
        ''' </summary>
        Public Const STR_EXCEL_ERROR_FILENAME As String = "ImportError.csv"

        Public Shared Function WinAppLogError(ByVal moduleName As String, ByVal errObj As Exception) As Boolean
            ' The text is the exception message, a space, then the stack trace with the source
            ' name appended right after it with no separator. A Nothing exception throws here
            ' before Log is reached.
            Return Log(STR_APPTYPE_WINAPP, STR_MSGTYPE_ERROR, moduleName, errObj.Message + " " + errObj.StackTrace + errObj.Source)
        End Function

        Public Shared Function WinServiceLogError(ByVal moduleName As String, ByVal errObj As Exception) As Boolean
            Return Log(STR_APPTYPE_WINSERVICE, STR_MSGTYPE_ERROR, moduleName, errObj.Message + " " + errObj.StackTrace + errObj.Source)
        End Function

        Public Shared Function WinAppLogInfo(ByVal moduleName As String, ByVal logMsg As String) As Boolean
            Return Log(STR_APPTYPE_WINAPP, STR_MSGTYPE_INFO, moduleName, logMsg)
        End Function
        Public Shared Function WinServiceLogInfo(ByVal moduleName As String, ByVal logMsg As String) As Boolean
            Return Log(STR_APPTYPE_WINSERVICE, STR_MSGTYPE_INFO, moduleName, logMsg)
        End Function

        Private Shared Function Log(ByVal appType As String, ByVal msgType As String, ByVal moduleName As String, ByVal logMsg As String) As Boolean
            Dim bResult As Boolean = False
            Dim errMsg As String
            Dim util As New FileSystemUtility
            Dim logDirPath As String = Nothing
            Dim writer As IO.StreamWriter = Nothing

            ' Entry layout: timestamp, bracketed application type, bracketed severity and
            ' bracketed module, separated by tabs, then CRLF so the message starts on its own
            ' line.
            errMsg = GenDateTime() + vbTab + _
                        "[" + appType + "]" + vbTab + _
                        "[" + msgType + "]" + vbTab + _
                        "[" + moduleName + "]" + vbCrLf + _
                        logMsg

            Try
                ' The directory is the relative segment ..\Log appended to whatever GetAppPath
                ' returns. If that call throws, the path stays Nothing and no file is written.
                logDirPath = util.GetAppPath() + "..\Log"
            Catch ex As Exception
                'do nothing
                logDirPath = Nothing
            End Try

            ' A Nothing path also fails the <> "" test, because Visual Basic compares Nothing as
            ' equal to an empty string.
            If Not logDirPath Is Nothing And logDirPath <> "" Then
                Try
                    If Not IO.Directory.Exists(logDirPath) Then
                        IO.Directory.CreateDirectory(logDirPath)
                    End If
                    logDirPath = logDirPath + System.IO.Path.DirectorySeparatorChar + GenFileName()
                    ' Opened in append mode, so each call adds to the current month's file and
                    ' creates it on the first write of that month.
                    writer = New IO.StreamWriter(logDirPath, True)
                    writer.WriteLine(errMsg)
                    bResult = True
                Catch ex1 As Exception
                    bResult = False
                Finally
                    ' The writer is closed even when WriteLine throws, so the file handle is not
                    ' held after a failure.
                    If Not writer Is Nothing Then
                        writer.Close()
                        writer = Nothing
                    End If
                End Try
            Else
                ' With no usable log directory nothing is written, yet the call still reports
                ' True.
                bResult = True
            End If
            Return bResult
        End Function

        Public Shared Function ExcelErrorLog(ByVal logMsg As String) As Boolean
            Dim bResult As Boolean = False
            Dim util As New FileSystemUtility
            Dim logDirPath As String = Nothing
            Dim fileName As String = Nothing
            Dim writer As IO.StreamWriter = Nothing

            Try
                logDirPath = util.GetAppPath() + "..\Log"
            Catch ex As Exception
                'do nothing
                logDirPath = Nothing
            End Try

            If Not logDirPath Is Nothing And logDirPath <> "" Then
                Try
                    If Not IO.Directory.Exists(logDirPath) Then
                        IO.Directory.CreateDirectory(logDirPath)
                    End If
                    fileName = logDirPath + System.IO.Path.DirectorySeparatorChar + STR_EXCEL_ERROR_FILENAME
                    ' An earlier file is renamed by putting the Formatter.ToYYYYMMDDHHMMSS(Now)
                    ' value before .csv. If a file with that name already exists, a numbered
                    ' suffix is added so the earlier archive is kept.
                    If IO.File.Exists(fileName) Then
                        ' Replacing .csv in the fixed name leaves ImportError followed by the
                        ' timestamp; .csv is added back on the next line.
                        Dim archiveBase As String = logDirPath + System.IO.Path.DirectorySeparatorChar + STR_EXCEL_ERROR_FILENAME.Replace(".csv", Formatter.ToYYYYMMDDHHMMSS(Now))
                        Dim archiveName As String = archiveBase + ".csv"
                        Dim archiveNo As Integer = 1
                        ' Example: if ImportError<stamp>.csv is taken, the loop tries
                        ' ImportError<stamp>_1.csv, then _2, and stops at the first free name.
                        While IO.File.Exists(archiveName)
                            archiveName = archiveBase + "_" + archiveNo.ToString() + ".csv"
                            archiveNo += 1
                        End While
                        IO.File.Move(fileName, archiveName)
                    End If
                    ' Opened with append set to False, so the file holds only this call's message
                    ' even when no earlier file was archived.
                    writer = New IO.StreamWriter(fileName, False)
                    writer.WriteLine(logMsg)
                    bResult = True
                Catch ex1 As Exception
                    bResult = False
                Finally
                    If Not writer Is Nothing Then
                        writer.Close()
                        writer = Nothing
                    End If
                End Try
            Else
                bResult = True
            End If
            Return bResult
        End Function
        Public Shared Sub ShowExcelErrorLog()
            Dim util As New FileSystemUtility
            Dim logDirPath As String

            Try
                logDirPath = util.GetAppPath() + "..\Log"
            Catch ex As Exception
                'do nothing
                logDirPath = Nothing
            End Try

            ' Unlike the writing methods, this neither creates the directory nor checks that the
            ' CSV exists before passing the path to DisplayFile.
            If Not logDirPath Is Nothing And logDirPath <> "" Then
                logDirPath = logDirPath + System.IO.Path.DirectorySeparatorChar + STR_EXCEL_ERROR_FILENAME
                util.DisplayFile(logDirPath)
            End If

        End Sub

        Private Shared Function GenDateTime() As String
            Return Date.Now.ToString(STR_FMT_LOG_DTTM)
        End Function
        Private Shared Function GenFileName() As String
            ' A four-digit year and two-digit month plus .LOG, giving one log file per calendar
            ' month. Log appends to whichever month is current at write time.
            Return Date.Now.ToString(STR_FMT_FILE_NAME) + ".LOG"
        End Function

        'for debugging
        Public Shared Function TempLog(ByVal logMsg As String) As Boolean
            Dim bResult As Boolean = False
            Dim util As New FileSystemUtility
            Dim logDirPath As String = Nothing
            Dim writer As IO.StreamWriter = Nothing

            Try
                logDirPath = util.GetAppPath() + "..\Log"
            Catch ex As Exception
                'do nothing
                logDirPath = Nothing
            End Try

            If Not logDirPath Is Nothing And logDirPath <> "" Then
                Try
                    If Not IO.Directory.Exists(logDirPath) Then
                        IO.Directory.CreateDirectory(logDirPath)
                    End If
                    logDirPath = logDirPath + System.IO.Path.DirectorySeparatorChar + "templog.log"
                    ' Uses the same directory handling as Log, but the message is written as
                    ' given, with no timestamp or header, and always to templog.log.
                    writer = New IO.StreamWriter(logDirPath, True)
                    writer.WriteLine(logMsg)
                    bResult = True
                Catch ex1 As Exception
                    bResult = False
                Finally
                    If Not writer Is Nothing Then
                        writer.Close()
                        writer = Nothing
                    End If
                End Try
            Else
                bResult = True
            End If
            Return bResult
        End Function
    End Class
End Namespace
