Imports Infrastructure.Logging

Namespace Data.Sql
    ''' <summary>	
    ''' Represents the condition for the "between" operator in a query.	
    ''' </summary>	
    Public Class SqlBetweenCondition
        Inherits SqlCondition

#Region "Declarations"

        ''' <summary>
        ''' The lower bound is kept in the base class's m_Value.
        ''' </summary>
        Protected m_Upper As Object

        Protected m_NotBetween As Boolean = False

#End Region

        ''' <summary>	
        ''' Constructor. Initializes condition with information of the lower bound of the range.	
        ''' </summary>	
        ''' <param name="colName">
        ''' Name of the original column will be used to compare with the range of values .
        ''' </param>
        ''' <param name="lowerEnd">
        ''' Information of the value considered to be the lower bound of the range.
        ''' </param>
        ''' <param name="upperEnd">
        ''' Information of the value considered to be the upper bound of the range.
        ''' </param>
        ''' <remarks>	
        ''' The "equal to" operator is used in this situation.
        ''' </remarks>	
        Public Sub New(ByVal colName As String, ByRef lowerEnd As Object, ByRef upperEnd As Object)
            ' ToSqlText in this class does not read the operator passed to the base. The range is
            ' always written by ToBetweenClause.
            MyBase.New(colName, SqlElement.SqlOperator.OPREquals, lowerEnd)
            ' ByRef arguments are only read here. Reassigning the caller's variable later does not
            ' change the condition.
            Me.m_Upper = upperEnd
        End Sub

        ''' <summary>	
        ''' Constructor. Initializes condition with information of the lower bound of the range. Identifies whether the search is made for data within the range of values or out of the range of values.
        ''' </summary>
        ''' <param name="colName">
        ''' Name of the original column will be used to compare with the range of values .
        ''' </param>
        ''' <param name="lowerEnd">
        ''' Information of the value considered to be the lower bound of the range.
        ''' </param>
        ''' <param name="upperEnd">
        ''' Information of the value considered to be the upper bound of the range.
        ''' </param>
        ''' <param name="notBetween">
        ''' Boolean value indicating whether the search is made for data out of the range of values.
        ''' </param>
        ''' <remarks>	
        ''' The "equal to" operator is used in this situation.
        ''' </remarks>	
        Public Sub New(ByVal colName As String, ByRef lowerEnd As Object, ByRef upperEnd As Object, ByVal notBetween As Boolean)
            ' Chaining sets both bounds first, and this constructor then adds only the negation
            ' flag.
            Me.New(colName, lowerEnd, upperEnd)
            Me.m_NotBetween = notBetween
        End Sub

        ''' <summary>	
        ''' Converts this into the text string of an sql statement.	
        ''' </summary>	
        ''' <param name="sb">
        ''' <b>SqlBuilder</b> instance used in this conversion process, particularly for converting the condition into suitable text string relying on the operator and data type of the column name.
        ''' </param>
        ''' <returns>
        ''' The resultant text string.
        ''' </returns>	
        Public Overrides Function ToSqlText(ByVal sb As SqlBuilder) As String
            ' When either bound is Nothing, no text is produced at all instead of an open-ended
            ' range such as lower-only.
            If Me.m_Value Is Nothing Or Me.m_Upper Is Nothing Then Return Nothing

            Dim notBetweenStr As String = String.Empty
            ' "NOT " is placed in front of the whole clause from ToBetweenClause, so the same
            ' clause text serves both the inside-range and the outside-range search.
            If Me.m_NotBetween Then notBetweenStr = "NOT "
            Return notBetweenStr & sb.ToBetweenClause(Me.m_ColName, Me.m_Value, Me.m_Upper)
        End Function

    End Class
End Namespace
