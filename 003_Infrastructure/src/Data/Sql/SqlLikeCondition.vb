' Renders a LIKE or NOT LIKE condition as SQL text. By default the match ignores case by wrapping
' both the column and the rendered value in the builder's upper-case expression. When case is not
' ignored, the builder's ordinary name-value pair is used with the chosen operator.
Namespace Data.Sql
    ''' <summary>
    ''' Summary description for SqlLikeCondition.
    ''' </summary>
    Public Class SqlLikeCondition : Inherits SqlCondition
        Protected m_CaseIgnored As Boolean = True

        Public Sub New(ByVal colName As String, ByVal value As Object)
            MyBase.New(colName, SqlOperator.OPRLike, value)
        End Sub

        Public Sub New(ByVal colName As String, ByVal value As Object, ByVal notLike As Boolean, ByVal caseIgnored As Boolean)
            Me.New(colName, value)
            If notLike Then
                Me.m_Opr = SqlOperator.OPRNotLike
            End If
            Me.m_CaseIgnored = caseIgnored
        End Sub

        Public Overrides Function ToSqlText(ByVal sb As SqlBuilder) As String
            ' With no value the condition produces no text at all, not an empty string.
            If Me.m_Value Is Nothing Then Return Nothing
            If Me.m_CaseIgnored Then
                Return String.Format("{0} {1} {2}", sb.ToUpperCase(m_ColName), sb.ToOprText(Me.m_Opr), sb.ToUpperCase(sb.CreateValueExpr(Me.m_Value)))
            Else
                Return sb.CreateNameValuePair(Me.m_ColName, Me.m_Value, Me.m_Opr)
            End If
        End Function

    End Class

End Namespace
