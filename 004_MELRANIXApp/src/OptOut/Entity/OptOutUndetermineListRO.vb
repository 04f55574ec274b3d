Namespace OptOut.Entity
''' <summary>
''' A mail in the opt-out mailbox that named no address to opt out; EMAIL_ID is the ten-digit
''' number of the sequence RUNTYPE_UNDETERMINE_ID, which also names its .eml file in
''' OptOut_Undetermine\.
''' </summary>
<Serializable()> Public Class OptOutUndetermineListRO
    Inherits Infrastructure.Data.RecordObject

    Public Shared ReadOnly RUNTYPE_UNDETERMINE_ID As String = "optOutUndetermineID"

    Public FLD_EMAIL_ID As String
    Public FLD_EMAIL_SENT_FROM As String
    Public FLD_EMAIL_SUBJECT As String
    Public FLD_EMAIL_CONTENT As String

    Public Shared ReadOnly FN_EMAIL_ID As String = "email_id"

    Public Sub New()
        m_TableName = "opt_out_undetermine_list"
        SetPrimaryKey(FN_EMAIL_ID)
    End Sub

End Class
End Namespace
