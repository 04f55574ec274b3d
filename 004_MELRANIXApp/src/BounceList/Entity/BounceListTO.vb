Namespace BounceList.Entity

<Serializable()> Public Class BounceListTO
    Inherits Infrastructure.Data.TableObject
    Public Sub New()
        MyBase.New(GetType(BounceListRO))
    End Sub

    Default Public Shadows ReadOnly Property Record(ByVal idx As Integer) As BounceListRO
        Get
            Return CType(MyBase.Record(idx), BounceListRO)
        End Get
    End Property
    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As BounceListRO
        Get
            Return CType(MyBase.ActiveRecord(idx), BounceListRO)
        End Get
    End Property
End Class
End Namespace
