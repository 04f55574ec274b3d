Namespace BounceList.Entity

<Serializable()> Public Class BounceExcludeListTO
    Inherits Infrastructure.Data.TableObject
    Public Sub New()
        MyBase.New(GetType(BounceExcludeListRO))
    End Sub

    Default Public Shadows ReadOnly Property Record(ByVal idx As Integer) As BounceExcludeListRO
        Get
            Return CType(MyBase.Record(idx), BounceExcludeListRO)
        End Get
    End Property
End Class
End Namespace
