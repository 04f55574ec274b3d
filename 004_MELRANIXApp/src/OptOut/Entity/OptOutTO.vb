Namespace OptOut.Entity

<Serializable()> Public Class OptOutTO
    Inherits Infrastructure.Data.TableObject
    Public Sub New()
        MyBase.New(GetType(OptOutRO))
    End Sub

    Default Public Shadows ReadOnly Property Record(ByVal idx As Integer) As OptOutRO
        Get
            Return CType(MyBase.Record(idx), OptOutRO)
        End Get
    End Property
    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As OptOutRO
        Get
            Return CType(MyBase.ActiveRecord(idx), OptOutRO)
        End Get
    End Property
End Class
End Namespace
