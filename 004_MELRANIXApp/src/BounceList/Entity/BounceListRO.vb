Namespace BounceList.Entity
''' <summary>
''' One bounced address with its hard and soft bounce counts and the last bounce mail's subject
''' and body. BOUNCE_TYPE is "0" hard, "1" soft.
''' </summary>
<Serializable()> Public Class BounceListRO
    Inherits Infrastructure.Data.ConcurrentRecordObject

    Public FLD_EMAIL As String
    Public FLD_BOUNCE_TYPE As String
    Public FLD_COUNT_HARD_BOUNCE As Object
    Public FLD_COUNT_SOFT_BOUNCE As Object
    Public FLD_EMAIL_SUBJECT As String
    Public FLD_EMAIL_CONTENT As String

    Public Shared ReadOnly FN_EMAIL As String = "email"
    Public Shared ReadOnly FN_BOUNCE_TYPE As String = "bounce_type"
    Public Shared ReadOnly FN_COUNT_HARD_BOUNCE As String = "count_hard_bounce"
    Public Shared ReadOnly FN_COUNT_SOFT_BOUNCE As String = "count_soft_bounce"
    Public Shared ReadOnly FN_EMAIL_SUBJECT As String = "email_subject"
    Public Shared ReadOnly FN_EMAIL_CONTENT As String = "email_content"
    Public Shared ReadOnly FN_LAST_MODIFY_DTTM As String = "last_modify_dttm"

    Public Sub New()
        m_TableName = "bounce_list"
        SetPrimaryKey(FN_EMAIL)
    End Sub
End Class
End Namespace
