Namespace BounceList.Entity
''' <summary>
''' A bounce mail whose bounced address could not be told; EMAIL_ID is the ten-digit number of the
''' sequence RUNTYPE_UNDETERMINE_ID, which also names its .eml file in Bounce_Undetermine\.
''' </summary>
<Serializable()> Public Class BounceUndetermineListRO
    Inherits Infrastructure.Data.RecordObject

    Public Shared ReadOnly RUNTYPE_UNDETERMINE_ID As String = "bounceUndetermineID"

    Public FLD_EMAIL_ID As String
    Public FLD_EMAIL_SENT_FROM As String
    Public FLD_EMAIL_SUBJECT As String
    Public FLD_EMAIL_CONTENT As String

    Public Shared ReadOnly FN_EMAIL_ID As String = "email_id"
    Public Shared ReadOnly FN_EMAIL_SENT_FROM As String = "email_sent_from"
    Public Shared ReadOnly FN_EMAIL_SUBJECT As String = "email_subject"
    Public Shared ReadOnly FN_EMAIL_CONTENT As String = "email_content"

    Public Sub New()
        m_TableName = "bounce_undetermine_list"
        SetPrimaryKey(FN_EMAIL_ID)
    End Sub

End Class
End Namespace
