Namespace Entity
    ''' <summary>
    ''' Maps one row of sys_running_no, keyed on running_cd. The FLD_ fields hold the values and the
    ''' FN_ constants hold the matching column names.
    ''' </summary>
    Public Class SequenceRO
        Inherits Data.RecordObject

        Public FLD_RUNNING_CD As String
        Public FLD_RUNNING_DESC As String
        Public FLD_LAST_USED_NO As Object
        Public FLD_MIN_VALUE As Object
        Public FLD_MAX_VALUE As Object
        Public FLD_IS_RECYCLE As Object
        Public FLD_INCREMENT_BY As Object
        ''' <summary>
        ''' Column names that callers can use when reading or setting values by field name.
        ''' </summary>
        Public Shared ReadOnly FN_RUNNING_CD As String = "running_cd"
        Public Shared ReadOnly FN_RUNNING_DESC As String = "running_desc"
        Public Shared ReadOnly FN_LAST_USED_NO As String = "last_used_no"
        Public Shared ReadOnly FN_MIN_VALUE As String = "min_value"
        Public Shared ReadOnly FN_MAX_VALUE As String = "max_value"
        Public Shared ReadOnly FN_IS_RECYCLE As String = "is_recycle"
        Public Shared ReadOnly FN_INCREMENT_BY As String = "increment_by"

        Public Sub New()
            MyBase.New()
            m_TableName = "sys_running_no"

            ' Setting the key here lets key-based statements, such as select, count or update by
            ' keys, find a row by running_cd.
            SetPrimaryKey(FN_RUNNING_CD)

        End Sub

    End Class
    ''' <summary>
    ''' Maps SYS_SYSTEM. No primary key is set, unlike SequenceRO.
    ''' </summary>
    Public Class SystemRO
        Inherits Data.RecordObject

        Public FLD_ASOFDATE As Object
        Public FLD_BASE_LANGUAGE As String
        Public Sub New()
            MyBase.New()
            m_TableName = "SYS_SYSTEM"


        End Sub
    End Class

End Namespace
