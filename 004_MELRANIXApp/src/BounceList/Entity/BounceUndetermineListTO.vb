Namespace BounceList.Entity

''' <summary>
''' Typed list of BounceUndetermineListRO records. The base TableObject is built for that record
''' type, and each property below shadows a base member only to cast its result. Callers can
''' therefore write list(i).FLD_EMAIL_ID without a CType.
''' </summary>
<Serializable()> Public Class BounceUndetermineListTO
    Inherits Infrastructure.Data.TableObject
    Public Sub New()
        MyBase.New(GetType(BounceUndetermineListRO))
    End Sub

    Default Public Shadows ReadOnly Property Record(ByVal idx As Integer) As BounceUndetermineListRO
        Get
            Return CType(MyBase.Record(idx), BounceUndetermineListRO)
        End Get
    End Property
    Public Shadows ReadOnly Property Cursor() As BounceUndetermineListRO
        Get
            Return CType(MyBase.Cursor, BounceUndetermineListRO)
        End Get
    End Property
    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As BounceUndetermineListRO
        Get
            Return CType(MyBase.ActiveRecord(idx), BounceUndetermineListRO)
        End Get
    End Property
End Class
End Namespace
