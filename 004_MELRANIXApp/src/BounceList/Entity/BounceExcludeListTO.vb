Namespace BounceList.Entity

<Serializable()> Public Class BounceExcludeListTO
    Inherits Infrastructure.Data.TableObject
    Public Sub New()
        MyBase.New(GetType(BounceExcludeListRO))
    End Sub
End Class
End Namespace
