Namespace Data.Sql

''' <summary>
''' Holds conditions and nested groups that are all joined by one relationship, AND or OR.
''' </summary>
Public Class SqlConditionGroup
    Inherits SqlElement

    Protected m_CondList As New ArrayList
    Protected m_Rel As SqlElement.SqlRelationship

    Public Sub New(ByVal rel As SqlElement.SqlRelationship)
        m_Rel = rel
    End Sub

    Public Function AddCondition(ByVal cond As SqlCondition) As Integer
        ' Returns the index from ArrayList.Add, which RemoveElement accepts.
        Return m_CondList.Add(cond)
    End Function

    Public Function AddConditionGroup(ByVal condGrp As SqlConditionGroup) As Integer
        Return m_CondList.Add(condGrp)
    End Function

    Public Sub RemoveElement(ByVal idx As Integer)
        m_CondList.RemoveAt(idx)
    End Sub

    Public Sub ClearElements()
        m_CondList.Clear()
    End Sub

    ''' <summary>
    ''' Children that render nothing are skipped. The first kept child opens the parenthesis and
    ''' later ones are joined by the relationship text: (a = 1 AND b = 2) with surrounding spaces.
    ''' When no child renders, it returns Nothing, so a parent group or caller can drop it too.
    ''' </summary>
    Public Overrides Function ToSqlText(ByVal sb As SqlBuilder) As String
        Dim elem As SqlElement
        Dim s As String = Nothing
        Dim sElem As String = Nothing
        For Each elem In m_CondList
            sElem = elem.ToSqlText(sb)
            ' VB compares Nothing as an empty string, so empty child text is also skipped.
            If (sElem <> Nothing) Then
                If (s = Nothing) Then
                    s = " (" & sElem
                Else
                    s = s & " " & sb.ToRelText(m_Rel) & " " & sElem
                End If
            End If
        Next elem
        If (s = Nothing) Then
            Return Nothing
        Else
            Return s & ") "
        End If
    End Function

End Class
End Namespace
