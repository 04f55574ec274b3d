Imports Infrastructure.Db
Imports System.Runtime.CompilerServices

Public Class SystemUtility

    '*******************************************************************************************************
    ' GetSystemDate
    '   Return current system date.
    '
    '   Method
    '       Get current system time
    '
    '*******************************************************************************************************
    Public Shared Function GetSystemDate() As DateTime
        Return GetSystemDateTime.Date
    End Function

    '*******************************************************************************************************
    ' GetSystemDateTime
    '   Return current system date and time.
    '
    '*******************************************************************************************************
    Public Shared Function GetSystemDateTime() As DateTime
        ' A DbConn is created here and closed in Finally, however the Try ends. The time returned
        ' is Date.Now from the local clock.
        Dim dbconn As New DbConn
        Try
            Return Date.Now
        Catch ex As Exception
            ' Any failure is replaced by a new exception with a fixed message, and the original is
            ' not attached as an inner exception.
            Throw New Exception("Cannot get current time from database.")
        Finally
            dbconn.CloseConnection()
            dbconn = Nothing
        End Try
    End Function

End Class

''' <summary>
''' Collects values in insertion order to find repeats. Two items count as equal when
''' ArrayList.IndexOf, using the stored objects' Equals, matches them.
''' </summary>
Public Class UniqueChecker
    Private m_List As New ArrayList

    Public Sub Clear()
        m_List.Clear()
    End Sub

    Public Sub AddItem(ByVal value As Object)
        m_List.Add(value)
    End Sub

    ''' <summary>
    ''' Returns the index of the first item that has an equal item after it, or -1 when there is
    ''' none or there are fewer than two items. Each item is searched for from the next position
    ''' onward. For example, {A, B, C, B} finds no later A but a later B at 3, so it returns 1.
    ''' </summary>
    Public Function FindFirstDuplicateItemIndex() As Integer
        Dim blnFound As Boolean = False
        Dim intRecord As Integer
        Dim objRecord As Object
        Dim intCount As Integer
        Dim intIndex As Integer = -1

        intRecord = 0
        intCount = m_List.Count

        If m_List.Count > 1 Then
            While (Not blnFound And intRecord < intCount)
                objRecord = m_List(intRecord)
                intIndex = m_List.IndexOf(objRecord, intRecord + 1)

                If intIndex <> -1 Then
                    blnFound = True
                Else
                    intRecord += 1
                End If
            End While
        End If

        If Not blnFound Then
            Return -1
        End If

        Return intRecord
    End Function
End Class
