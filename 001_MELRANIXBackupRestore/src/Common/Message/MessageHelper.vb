Imports Infrastructure.Logging
Imports Infrastructure.Web.UI.ScreenMessage
Imports System.Resources

Namespace Common.Message
    ''' <summary>
    ''' Responsible for providing the routines to internally populate and
    ''' display the errors.
    ''' </summary>
    Public Class MessageHelper
        ''' <summary>
        ''' Shared managers are created once and read resources embedded in this assembly by base
        ''' name: the assembly's name, which is its root namespace, then Message or CommonLabel (the
        ''' main program compiles this file too).
        ''' </summary>
        Protected Shared m_Message As New ResourceManager( _
                GetType(MessageHelper).Assembly.GetName().Name & ".Message", GetType(MessageHelper).Assembly)
        Protected Shared m_CommonLabel As New ResourceManager( _
                GetType(MessageHelper).Assembly.GetName().Name & ".CommonLabel", GetType(MessageHelper).Assembly)

        ''' <summary>
        ''' A lookup that throws yields "". A key missing from an existing resource gives Nothing
        ''' from GetString, not "".
        ''' </summary>
        Public Shared Function GetMessageText(ByVal id As String) As String
            Dim ret As String
            Try
                ret = m_Message.GetString(id)
            Catch ex As Exception
                ret = ""
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' The number is used as a string key. For example, 102 looks up "102".
        ''' </summary>
        Public Shared Function GetMessageText(ByVal id As Integer) As String
            Return GetMessageText(id.ToString)
        End Function

        ''' <summary>
        ''' Display the exception message
        ''' </summary>
        ''' <param name="ex">The captured exception.</param>
        Public Shared Sub ShowException(ByVal ex As Exception)
            ' Any failure while building or showing the message falls back to a plain box, so the
            ' caller never gets an exception from here.
            Try
                Dim errList As New MessageList
                ' Message and stack trace form one entry, so no bullet is added.
                errList.AddMessage(ex.Message & vbCrLf & ex.StackTrace, Nothing)
                ShowMsg(ScreenMessageType.Exception, errList, _
                        m_CommonLabel.GetString("LblProgExTitle"))
            Catch ex2 As Exception
                MessageBox.Show("Error showing exception.")
            End Try
        End Sub

        ''' <summary>
        ''' Log the exception and add the display message to the list
        ''' </summary>
        ''' <param name="ex">The captured exception.</param>
        Public Shared Sub AddMessageListWithLog( _
                ByVal ex As Exception, ByVal moduleName As String, _
                ByVal errDisplayMsg As String, ByRef msgList As MessageList)

            Try
                ' The text is added before logging, so it stays in the list even if logging
                ' throws. A Nothing list falls through to the fallback box.
                msgList.AddMessage(errDisplayMsg)
                ExceptionLogger.WinAppLogError(moduleName, ex)
            Catch ex2 As Exception
                MessageBox.Show("Error showing exception.")
            End Try
        End Sub

        ''' <summary>
        ''' Log then display the exception message
        ''' </summary>
        ''' <param name="ex">The captured exception.</param>
        Public Shared Sub ShowExceptionWithLog( _
                ByVal ex As Exception, ByVal moduleName As String, _
                ByVal errDisplayMsg As String)

            Try
                Dim errList As New MessageList
                errList.AddMessage(errDisplayMsg, Nothing)
                ' Logging comes before the dialog, so the error is recorded before the user
                ' dismisses the box.
                ExceptionLogger.WinAppLogError(moduleName, ex)
                ShowMsg(ScreenMessageType.Exception, errList, _
                        m_CommonLabel.GetString("LblProgExTitle"))
            Catch ex2 As Exception
                MessageBox.Show("Error showing exception.")
            End Try
        End Sub

        ''' <summary>
        ''' Displays the confirmation message with the specified image,
        ''' button and default button.
        ''' </summary>
        ''' <param name="msgText">The message of the box.</param>
        ''' <returns>The button that was pressed.</returns>
        Public Shared Function ConfirmMsg( _
                ByVal msgText As String, _
                ByVal button As MessageBoxButtons) As MsgBoxResult
            ' DialogResult converts to MsgBoxResult because the two enums share numeric values (OK
            ' 1, Cancel 2, Yes 6, No 7). The first button is the default.
            Return MessageBox.Show(msgText, _
                     m_CommonLabel.GetString("LblSystemMessage"), _
                     button, MessageBoxIcon.Question, _
                     MessageBoxDefaultButton.Button1)

        End Function : 'ConfirmMsg

        ''' <summary>
        ''' Displays the specified message.
        ''' </summary>
        ''' <param name="msgText">The message of the box.</param>
        Public Shared Overloads Sub ShowMsg( _
                ByVal type As ScreenMessageType, _
                ByVal msgText As String)

            Dim msgList As New MessageList()
            msgList.AddMessage(msgText, Nothing)
            ShowMsg(type, msgList)
        End Sub

        Public Shared Overloads Sub ShowMsg(ByVal type As ScreenMessageType, _
                ByVal msgText As String, _
                ByVal title As String)

            Dim msgList As New MessageList()
            msgList.AddMessage(msgText, Nothing)
            ShowMsg(type, msgList, title)
        End Sub

        ''' <summary>
        ''' Displays the messages of the specified list.
        ''' </summary>
        ''' <param name="msgList">The message list to be shown.</param>
        Public Overloads Shared Sub ShowMsg( _
                ByVal type As ScreenMessageType, _
                ByVal msgList As MessageList)

            ShowMsg(type, msgList, _
                    m_CommonLabel.GetString("LblSystemMessage"))

        End Sub : 'ShowMsg

        Public Overloads Shared Sub ShowMsg( _
                ByVal type As ScreenMessageType, _
                ByVal msgList As MessageList, _
                ByVal title As String)

            Dim i As Integer
            Dim bullet As String = ""
            ' The "- " bullet is used only for two or more messages. A single message is shown
            ' bare.
            If msgList.Count > 1 Then
                bullet = "- "
            End If
            Dim img As MsgBoxStyle
            ' Any other type leaves img at 0, which shows no icon.
            Select Case type
                Case ScreenMessageType.Info
                    img = MsgBoxStyle.Information
                Case ScreenMessageType.Warning
                    img = MsgBoxStyle.Exclamation
                Case ScreenMessageType.Exception
                    img = MsgBoxStyle.Critical
            End Select

            ' An empty list shows nothing.
            If msgList.Count > 0 Then
                ' Fetch the join message
                Dim msg As New System.Text.StringBuilder
                For i = 0 To msgList.Count - 1
                    msg.Append(bullet & msgList.GetMessage(i))
                    ' A newline goes between entries but not after the last. For example, "A" and
                    ' "B" give "- A", a newline, then "- B".
                    If i <> msgList.Count - 1 Then
                        msg.Append(vbNewLine)
                    End If
                Next

                ' Show message
                MsgBox(msg.ToString, img, title)
            End If

            Return

        End Sub : 'ShowMsg

        ''' <summary>
        ''' For example, row 3 gives "(", the LblLine text, then "3)".
        ''' </summary>
        Public Shared Function GetRowText(ByVal row As Integer) As String
            Return "(" & m_CommonLabel.GetString("LblLine") & row.ToString & ")"
        End Function
    End Class
End Namespace
