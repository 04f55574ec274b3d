Namespace OptOut.Entity
''' <summary>
''' One opted-out address. OPT_OUT_TYPE is "0" when the service read it from the opt-out mailbox,
''' "1" when it was imported from a file.
''' </summary>
<Serializable()> Public Class OptOutRO
    Inherits Infrastructure.Data.ConcurrentRecordObject

    Public FLD_EMAIL As String
    Public FLD_OPT_OUT_TYPE As String

    Public Shared ReadOnly FN_EMAIL As String = "email"

    Public Sub New()
        m_TableName = "opt_out_list"
        SetPrimaryKey(FN_EMAIL)
    End Sub

End Class
End Namespace
