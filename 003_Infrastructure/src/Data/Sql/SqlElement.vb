Namespace Data.Sql

''' <summary>
''' Base for anything that renders itself to SQL text through a SqlBuilder. SqlConditionGroup treats
''' a Nothing result as no condition.
''' </summary>
Public MustInherit Class SqlElement

    ''' <summary>
    ''' SqlBuilder.ToOprText maps each value to its SQL text.
    ''' </summary>
    Public Enum SqlOperator As Integer
        OPREquals
        OPRNotEquals
        OPRLike
        OPRNotLike
        OPRGreaterThan
        OPRGreaterEquals
        OPRLessThan
        OPRLessEquals
        OPRIsNull
        OPRIsNotNull
        OPRIn
        OPRNotIn
    End Enum

    Public Enum SqlRelationship As Integer
        RELAnd
        RELOr
    End Enum

    Public MustOverride Function ToSqlText(ByVal sb As SqlBuilder) As String

End Class
End Namespace
