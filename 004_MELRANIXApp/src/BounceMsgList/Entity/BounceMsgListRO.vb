Namespace BounceMsgList.Entity
''' <summary>
''' One row of bounce_msg_list, keyed by bounce_msg, so each message text maps to one bounce_type.
''' The FLD_ fields carry the values, while the FN_ constants hold the column names used for the key
''' and in order-by strings.
''' </summary>
<Serializable()> Public Class BounceMsgListRO
    Inherits Infrastructure.Data.RecordObject

    Public FLD_BOUNCE_MSG As String
    Public FLD_BOUNCE_TYPE As String

    Public Shared ReadOnly FN_BOUNCE_MSG As String = "bounce_msg"
    Public Shared ReadOnly FN_BOUNCE_TYPE As String = "bounce_type"

    Public Sub New()
        m_TableName = "bounce_msg_list"
        SetPrimaryKey(FN_BOUNCE_MSG)
    End Sub
    ''' <summary>
    ''' Shadows the base Clone only to return the typed record.
    ''' </summary>
    Public Shadows ReadOnly Property Clone() As BounceMsgListRO
        Get
            Return CType(MyBase.Clone, BounceMsgListRO)
        End Get
    End Property

End Class

''' <summary>
''' Typed list of BounceMsgListRO. The default Record property lets callers index it as list(i) and
''' get a BounceMsgListRO without a cast.
''' </summary>
<Serializable()> Public Class BounceMsgListTO
    Inherits Infrastructure.Data.TableObject
    Public Sub New()
        MyBase.New(GetType(BounceMsgListRO))
    End Sub

    Default Public Shadows ReadOnly Property Record(ByVal idx As Integer) As BounceMsgListRO
        Get
            Return CType(MyBase.Record(idx), BounceMsgListRO)
        End Get
    End Property
    Public Shadows ReadOnly Property Cursor() As BounceMsgListRO
        Get
            Return CType(MyBase.Cursor, BounceMsgListRO)
        End Get
    End Property
    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As BounceMsgListRO
        Get
            Return CType(MyBase.ActiveRecord(idx), BounceMsgListRO)
        End Get
    End Property
End Class
End Namespace
