Namespace BounceList.Entity
''' <summary>An address that is never counted as the bounced one (the program's own senders).</summary>
<Serializable()> Public Class BounceExcludeListRO
    Inherits Infrastructure.Data.RecordObject

    Public FLD_EMAIL As String

    Public Shared ReadOnly FN_EMAIL As String = "email"

    Public Sub New()
        m_TableName = "bounce_exclude_list"
        SetPrimaryKey(FN_EMAIL)
    End Sub

End Class
End Namespace
