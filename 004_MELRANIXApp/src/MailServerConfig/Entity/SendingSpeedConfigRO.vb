' Maps rows of the send_speed table, keyed by speed_id, the same way as the mail server records:
' FLD_ fields for values, shared FN_ strings for column names, and a typed table object,
' SendingSpeedConfigTO, over them.
Option Explicit On 

Namespace MailServerConfig.Entity

<Serializable()> Public Class SendingSpeedConfigRO : Inherits Infrastructure.Data.RecordObject

    '***** DB column name
    Public FLD_SPEED_ID As Object
    ''' <summary>
    ''' The size and interval fields are typed Object, so they can hold whatever the database
    ''' returns, numbers or DBNull, while is_default is held as a string.
    ''' </summary>
    Public FLD_BLOCK_SIZE As Object
    Public FLD_SEND_INTERVAL As Object
    Public FLD_BLOCK_INTERVAL As Object
    Public FLD_IS_DEFAULT As String
    '***** Table field names
    Public Shared ReadOnly FN_SPEED_ID As String = "speed_id"
    Public Shared ReadOnly FN_BLOCK_SIZE As String = "block_size"
    Public Shared ReadOnly FN_SEND_INTERVAL As String = "send_interval"
    Public Shared ReadOnly FN_BLOCK_INTERVAL As String = "block_interval"
    Public Shared ReadOnly FN_IS_DEFAULT As String = "is_default"

    Public Sub New()
        MyBase.new()

        ' SendingSpeedConfigDao creates an empty record just to read this name when it counts the
        ' rows in the table.
        m_TableName = "send_speed"

        SetPrimaryKey(FN_SPEED_ID)
    End Sub

    Public Overloads ReadOnly Property Clone() As SendingSpeedConfigRO
        Get
            Return DirectCast(MyBase.Clone(), SendingSpeedConfigRO)
        End Get
    End Property
End Class

<Serializable()> Public Class SendingSpeedConfigTO : Inherits Infrastructure.Data.TableObject

    Public Sub New()
        MyBase.new(GetType(SendingSpeedConfigRO))

    End Sub

    Default Public Overloads ReadOnly Property Record(ByVal idx As Integer) As SendingSpeedConfigRO
        Get
            Return DirectCast(MyBase.Record(idx), SendingSpeedConfigRO)
        End Get
    End Property

    Public Overloads ReadOnly Property Cursor() As SendingSpeedConfigRO
        Get
            Return DirectCast(MyBase.Cursor(), SendingSpeedConfigRO)
        End Get
    End Property

    Public Overloads ReadOnly Property ActiveRecord(ByVal idx As Integer) As SendingSpeedConfigRO
        Get
            Return DirectCast(MyBase.ActiveRecord(idx), SendingSpeedConfigRO)
        End Get
    End Property

End Class

End Namespace
