' Writes severity-tagged lines to a daily trace file through System.Diagnostics.Trace and,
' separately, writes entries to a Windows event log, each switched on by an application setting.
' Init must run first: it reads the settings into shared fields, fills in defaults, and opens the
' trace listener and then the event log. Until Init runs, both switches are False, so every
' logging call does nothing. Each trace write checks the date and reopens the listener on a new
' file when the day changes. Event log failures are reported through the trace path.
Option Strict On
Imports System.Diagnostics
Imports System.Text
Imports System.Configuration
Imports System.IO
Imports Infrastructure.Resource

Namespace Logging
''' <summary>
''' Logging mechanism supporting windows trace
''' and event logger.
''' </summary>
    Public Class Logger

#Region "Constants"
        Public Const STR_FMT_LOG_DTTM As String = "yyyy-MM-dd HH:mm:ss"
        Public Const STR_FMT_LOGFILE_DT As String = "yyyyMMdd"
        Public Const STR_EVTLOG_APPLICATION As String = "Application"
        Public Const STR_EVTSRC_UNKNOWN As String = "Unknown"
        Public Const STR_SVRT_INFO As String = "INFO"
        Public Const STR_SVRT_WARNING As String = "WARNING"
        Public Const STR_SVRT_ERROR As String = "ERROR"
#End Region

#Region "Declarations"
        Private Shared m_EventLogName As String
        Private Shared m_EventLogSource As String
        Private Shared m_TraceDir As String
        Private Shared m_Trace As Boolean
        ''' <summary>
        ''' The listener this class registered with Trace, kept so it can be removed and disposed
        ''' when the day rolls over.
        ''' </summary>
        Private Shared m_LogLsnr As TextWriterTraceListener
        ''' <summary>
        ''' Day the current trace file was opened for, compared with today before every trace write.
        ''' </summary>
        Private Shared m_LastDate As Date
        Private Shared m_EventLog As EventLog
        Private Shared m_LogEvent As Boolean
#End Region

#Region "Constructor"
        Public Shared Sub Init()

            m_EventLogName = ConfigurationManager.AppSettings("LOG_EVENT_LOG_NAME")
            m_EventLogSource = ConfigurationManager.AppSettings("LOG_EVENT_LOG_SOURCE")
            m_TraceDir = ConfigurationManager.AppSettings("LOG_TRACE_DIR")
            ' String.Compare with ignoreCase True, so only a setting equal to TRUE in any letter
            ' case enables tracing. A missing setting compares unequal and leaves tracing off.
            m_Trace = CBool(IIf(String.Compare(ConfigurationManager.AppSettings("LOG_TRACE_ENABLED"), "TRUE", True) = 0, True, False))
            m_LogEvent = CBool(IIf(String.Compare(ConfigurationManager.AppSettings("LOG_EVENT_ENABLED"), "TRUE", True) = 0, True, False))

            If m_EventLogName Is Nothing Then
                m_EventLogName = STR_EVTLOG_APPLICATION
            End If

            If m_EventLogSource Is Nothing Then
                m_EventLogSource = STR_EVTSRC_UNKNOWN
            End If

            If m_TraceDir Is Nothing Then
                m_TraceDir = IO.Path.GetTempPath()
            End If

            ' The listener is set up before the event log so that a failure creating the event log
            ' can still be written to the trace file.
            If m_Trace Then
                InitLogListener()
            End If

            If m_LogEvent Then
                Try
                    ' The "." machine name targets the local computer. If construction throws,
                    ' m_EventLog stays Nothing while m_LogEvent remains True, so later event
                    ' writes throw and are caught in WriteEventEntry.
                    m_EventLog = New EventLog(m_EventLogName, ".", m_EventLogSource)
                Catch ex As Exception
                    LogError("Logger: " & ex.ToString())
                End Try
            End If

        End Sub

        Private Shared Sub InitLogListener()
            Dim envID As String = ConfigManager.GetConfig("ENV_ID")
            Dim fileName As StringBuilder = New StringBuilder
            ' Removing and disposing the old listener releases the previous day's file. Without
            ' this step, Trace would keep writing every line to the old file as well.
            If Not m_LogLsnr Is Nothing Then
                Trace.Listeners.Remove(m_LogLsnr)
                m_LogLsnr.Dispose()
            End If
            fileName.Append(m_TraceDir)
            fileName.Append(IO.Path.DirectorySeparatorChar)
            ' Example: an ENV_ID of PRD gives PRD_ followed by the yyyyMMdd date and .trc in the
            ' trace directory. A Nothing value drops the prefix.
            fileName.Append(CStr(IIf(envID Is Nothing, String.Empty, envID & "_")))
            fileName.Append(Date.Today.ToString(Logger.STR_FMT_LOGFILE_DT))
            fileName.Append(".trc")
            m_LastDate = Date.Today
            m_LogLsnr = New TextWriterTraceListener(fileName.ToString())
            Trace.Listeners.Add(m_LogLsnr)
        End Sub

#End Region

#Region "LogFileHandling"
        Private Shared Sub CheckLogFile()
            ' Runs before every trace write, so the first message after midnight moves output to a
            ' new day's file.
            If Not Date.Today.Equals(m_LastDate) Then
                InitLogListener()
            End If
        End Sub
#End Region

#Region "Formating"
        Private Shared Function FormatMessage(ByVal msg As String, _
                                       ByVal msgType As String) As String
            Dim fMsg As StringBuilder = New StringBuilder()

            ' One line: timestamp, tab, bracketed severity, tab, message. It spans several lines
            ' only if msg itself contains line breaks.
            fMsg.Append(DateTime.Now.ToString(Logger.STR_FMT_LOG_DTTM))
            fMsg.Append(ControlChars.Tab)
            fMsg.Append("[" + msgType + "]")
            fMsg.Append(ControlChars.Tab)
            fMsg.Append(msg)

            Return (fMsg.ToString())
        End Function

#End Region

#Region "LogMessage"
        Private Shared Sub WriteTrace(ByVal msg As String)
            CheckLogFile()
            System.Diagnostics.Trace.WriteLine(msg)
            ' Flushing after each line makes the entry reach the file at once, rather than when
            ' the listener's buffer fills or is disposed.
            System.Diagnostics.Trace.Flush()
        End Sub

        Public Shared Sub LogInfo(ByVal msg As String)
            If m_Trace Then
                WriteTrace(FormatMessage(msg, STR_SVRT_INFO))
            End If
        End Sub

        Public Shared Sub LogError(ByVal msg As String)
            If m_Trace Then
                WriteTrace(FormatMessage(msg, STR_SVRT_ERROR))
            End If
        End Sub

        Public Shared Sub LogWarning(ByVal msg As String)
            If m_Trace Then
                WriteTrace(FormatMessage(msg, STR_SVRT_WARNING))
            End If
        End Sub

        Public Shared Sub LogInfoEvent(ByVal msg As String)
            ' Event entries get no timestamp or severity text; the severity is carried by the
            ' entry type instead.
            WriteEventEntry(msg, EventLogEntryType.Information)
        End Sub

        Public Shared Sub LogWarningEvent(ByVal msg As String)
            WriteEventEntry(msg, EventLogEntryType.Warning)
        End Sub

        Public Shared Sub LogErrorEvent(ByVal msg As String)
            WriteEventEntry(msg, EventLogEntryType.Error)
        End Sub

#End Region

#Region "EventLogHandling"
        Private Shared Sub WriteEventEntry(ByVal msg As String, ByVal entryType As EventLogEntryType)
            If m_LogEvent Then
                Try
                    m_EventLog.WriteEntry(msg, entryType)
                Catch ex As Exception
                    ' The failure goes to the trace file, which is written only when tracing is
                    ' enabled.
                    LogError("Logger: " + ex.ToString)
                End Try
            End If
        End Sub
#End Region

    End Class

End Namespace
