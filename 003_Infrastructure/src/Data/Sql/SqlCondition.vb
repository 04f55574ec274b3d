Namespace Data.Sql

''' <summary>
''' A single column comparison. It renders through the builder's CreateNameValuePair, so quoting and
''' vendor date syntax stay in SqlBuilder.
''' </summary>
Public Class SqlCondition
    Inherits SqlElement

    Protected m_ColName As String = Nothing
    Protected m_Opr As SqlElement.SqlOperator
    Protected m_Value As Object = Nothing
    ''' <summary>
    ''' When True, the value is written as raw SQL, such as a column reference, instead of as a
    ''' literal.
    ''' </summary>
    Protected m_ValueIsPsudo As Boolean = False

    Public Sub New(ByVal colName As String, ByVal opr As SqlElement.SqlOperator, _
                   ByVal value As Object)
        m_ColName = colName
        m_Opr = opr
        m_Value = value
    End Sub

    Public Sub New(ByVal colName As String, ByVal opr As SqlElement.SqlOperator, _
                   ByVal value As Object, ByVal valueIsPsudo As Boolean)
        m_ColName = colName
        m_Opr = opr
        m_Value = value
        m_ValueIsPsudo = valueIsPsudo
    End Sub

    Public Overrides Function ToSqlText(ByVal sb As SqlBuilder) As String
        ' A Nothing value with an operator that needs one yields Nothing, so the enclosing group
        ' skips the condition instead of writing col = NULL.
        If ((m_Value Is Nothing) And (m_Opr <> SqlElement.SqlOperator.OPRIsNull) _
            And (m_Opr <> SqlElement.SqlOperator.OPRIsNotNull)) Then Return Nothing
        Return sb.CreateNameValuePair(m_ColName, m_Value, m_Opr, m_ValueIsPsudo)
    End Function

End Class
End Namespace
