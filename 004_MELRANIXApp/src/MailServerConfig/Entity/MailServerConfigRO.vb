' Describes one row of the mail_server_config_list table for the record framework in
' Infrastructure.Data: the public FLD_ fields carry a row's values and the shared FN_ strings give
' the matching column names, paired by suffix. The constructor sets the table name and makes
' server_type the primary key, which MailServerConfigDao also uses as its default sort column.
' MailServerConfigTO is the typed collection over these records; it passes the record type to its
' base and casts each record it hands back. Both types are marked Serializable, so any field added
' here must itself be serializable.
Option Explicit On 

Namespace MailServerConfig.Entity

<Serializable()> Public Class MailServerConfigRO : Inherits Infrastructure.Data.RecordObject

    '***** DB column name
    Public FLD_SERVER_TYPE As String
    ''' <summary>
    ''' The three SSL columns and setting_1 to setting_50 are all held as strings, so any numeric or
    ''' true/false meaning is up to the code that reads them, and a field never assigned stays
    ''' Nothing.
    ''' </summary>
    Public FLD_CONNECTSSL As String
    Public FLD_OUPOUTSSL As String
    Public FLD_HARDBOUNCESSL As String
    Public FLD_SETTING_1 As String
    Public FLD_SETTING_2 As String
    Public FLD_SETTING_3 As String
    Public FLD_SETTING_4 As String
    Public FLD_SETTING_5 As String
    Public FLD_SETTING_6 As String
    Public FLD_SETTING_7 As String
    Public FLD_SETTING_8 As String
    Public FLD_SETTING_9 As String
    Public FLD_SETTING_10 As String
    Public FLD_SETTING_11 As String
    Public FLD_SETTING_12 As String
    Public FLD_SETTING_13 As String
    Public FLD_SETTING_14 As String
    Public FLD_SETTING_15 As String
    Public FLD_SETTING_16 As String
    Public FLD_SETTING_17 As String
    Public FLD_SETTING_18 As String
    Public FLD_SETTING_19 As String
    Public FLD_SETTING_20 As String
    Public FLD_SETTING_21 As String
    Public FLD_SETTING_22 As String
    Public FLD_SETTING_23 As String
    Public FLD_SETTING_24 As String
    Public FLD_SETTING_25 As String
    Public FLD_SETTING_26 As String
    Public FLD_SETTING_27 As String
    Public FLD_SETTING_28 As String
    Public FLD_SETTING_29 As String
    Public FLD_SETTING_30 As String
    Public FLD_SETTING_31 As String
    Public FLD_SETTING_32 As String
    Public FLD_SETTING_33 As String
    Public FLD_SETTING_34 As String
    Public FLD_SETTING_35 As String
    Public FLD_SETTING_36 As String
    Public FLD_SETTING_37 As String
    Public FLD_SETTING_38 As String
    Public FLD_SETTING_39 As String
    Public FLD_SETTING_40 As String
    Public FLD_SETTING_41 As String
    Public FLD_SETTING_42 As String
    Public FLD_SETTING_43 As String
    Public FLD_SETTING_44 As String
    Public FLD_SETTING_45 As String
    Public FLD_SETTING_46 As String
    Public FLD_SETTING_47 As String
    Public FLD_SETTING_48 As String
    Public FLD_SETTING_49 As String
    Public FLD_SETTING_50 As String

    '***** Table field names
    Public Shared ReadOnly FN_SERVER_TYPE As String = "server_type"
    ''' <summary>
    ''' Column names are literal strings, not built from the field names, so they must match the
    ''' table exactly; for example the hard bounce field maps to the column hardBoundSSL.
    ''' </summary>
    Public Shared ReadOnly FN_CONNECTSSL As String = "connectSSL"
    Public Shared ReadOnly FN_OUPOUTSSL As String = "oupOutSSL"
    Public Shared ReadOnly FN_HARDBOUNCESSL As String = "hardBoundSSL"
    ''' <summary>
    ''' The setting names follow one pattern, setting_N for N from 1 to 50, matching FLD_SETTING_1
    ''' to FLD_SETTING_50 above.
    ''' </summary>
    Public Shared ReadOnly FN_SETTING_1 As String = "setting_1"
    Public Shared ReadOnly FN_SETTING_2 As String = "setting_2"
    Public Shared ReadOnly FN_SETTING_3 As String = "setting_3"
    Public Shared ReadOnly FN_SETTING_4 As String = "setting_4"
    Public Shared ReadOnly FN_SETTING_5 As String = "setting_5"
    Public Shared ReadOnly FN_SETTING_6 As String = "setting_6"
    Public Shared ReadOnly FN_SETTING_7 As String = "setting_7"
    Public Shared ReadOnly FN_SETTING_8 As String = "setting_8"
    Public Shared ReadOnly FN_SETTING_9 As String = "setting_9"
    Public Shared ReadOnly FN_SETTING_10 As String = "setting_10"
    Public Shared ReadOnly FN_SETTING_11 As String = "setting_11"
    Public Shared ReadOnly FN_SETTING_12 As String = "setting_12"
    Public Shared ReadOnly FN_SETTING_13 As String = "setting_13"
    Public Shared ReadOnly FN_SETTING_14 As String = "setting_14"
    Public Shared ReadOnly FN_SETTING_15 As String = "setting_15"
    Public Shared ReadOnly FN_SETTING_16 As String = "setting_16"
    Public Shared ReadOnly FN_SETTING_17 As String = "setting_17"
    Public Shared ReadOnly FN_SETTING_18 As String = "setting_18"
    Public Shared ReadOnly FN_SETTING_19 As String = "setting_19"
    Public Shared ReadOnly FN_SETTING_20 As String = "setting_20"
    Public Shared ReadOnly FN_SETTING_21 As String = "setting_21"
    Public Shared ReadOnly FN_SETTING_22 As String = "setting_22"
    Public Shared ReadOnly FN_SETTING_23 As String = "setting_23"
    Public Shared ReadOnly FN_SETTING_24 As String = "setting_24"
    Public Shared ReadOnly FN_SETTING_25 As String = "setting_25"
    Public Shared ReadOnly FN_SETTING_26 As String = "setting_26"
    Public Shared ReadOnly FN_SETTING_27 As String = "setting_27"
    Public Shared ReadOnly FN_SETTING_28 As String = "setting_28"
    Public Shared ReadOnly FN_SETTING_29 As String = "setting_29"
    Public Shared ReadOnly FN_SETTING_30 As String = "setting_30"
    Public Shared ReadOnly FN_SETTING_31 As String = "setting_31"
    Public Shared ReadOnly FN_SETTING_32 As String = "setting_32"
    Public Shared ReadOnly FN_SETTING_33 As String = "setting_33"
    Public Shared ReadOnly FN_SETTING_34 As String = "setting_34"
    Public Shared ReadOnly FN_SETTING_35 As String = "setting_35"
    Public Shared ReadOnly FN_SETTING_36 As String = "setting_36"
    Public Shared ReadOnly FN_SETTING_37 As String = "setting_37"
    Public Shared ReadOnly FN_SETTING_38 As String = "setting_38"
    Public Shared ReadOnly FN_SETTING_39 As String = "setting_39"
    Public Shared ReadOnly FN_SETTING_40 As String = "setting_40"
    Public Shared ReadOnly FN_SETTING_41 As String = "setting_41"
    Public Shared ReadOnly FN_SETTING_42 As String = "setting_42"
    Public Shared ReadOnly FN_SETTING_43 As String = "setting_43"
    Public Shared ReadOnly FN_SETTING_44 As String = "setting_44"
    Public Shared ReadOnly FN_SETTING_45 As String = "setting_45"
    Public Shared ReadOnly FN_SETTING_46 As String = "setting_46"
    Public Shared ReadOnly FN_SETTING_47 As String = "setting_47"
    Public Shared ReadOnly FN_SETTING_48 As String = "setting_48"
    Public Shared ReadOnly FN_SETTING_49 As String = "setting_49"
    Public Shared ReadOnly FN_SETTING_50 As String = "setting_50"

    Public Sub New()
        MyBase.new()

        ' The DAO code builds query text by appending TableName, as in select * from plus this
        ' name, so the value reaches SQL unquoted and has to stay a plain table name.
        m_TableName = "mail_server_config_list"

        ' server_type is the only key column set here; the DAO sorts by the same column when a
        ' search is made without an explicit order.
        SetPrimaryKey(FN_SERVER_TYPE)
    End Sub

    ''' <summary>
    ''' Shadows the base Clone with a typed property; DirectCast throws InvalidCastException if the
    ''' base copy is not a MailServerConfigRO.
    ''' </summary>
    Public Overloads ReadOnly Property Clone() As MailServerConfigRO
        Get
            Return DirectCast(MyBase.Clone(), MailServerConfigRO)
        End Get
    End Property
End Class

<Serializable()> Public Class MailServerConfigTO : Inherits Infrastructure.Data.TableObject

    Public Sub New()
        ' The casts in the properties below rely on the base holding records of the type passed
        ' here.
        MyBase.new(GetType(MailServerConfigRO))

    End Sub

    ''' <summary>
    ''' Default property, so a table object t can be indexed as t(i); the result is cast to the
    ''' concrete record type.
    ''' </summary>
    Default Public Overloads ReadOnly Property Record(ByVal idx As Integer) As MailServerConfigRO
        Get
            Return DirectCast(MyBase.Record(idx), MailServerConfigRO)
        End Get
    End Property

    ''' <summary>
    ''' Typed view of the base Cursor; which record the cursor points at is kept by the base class.
    ''' </summary>
    Public Overloads ReadOnly Property Cursor() As MailServerConfigRO
        Get
            Return DirectCast(MyBase.Cursor(), MailServerConfigRO)
        End Get
    End Property

    ''' <summary>
    ''' Typed view of the base ActiveRecord at idx; like Record, it throws InvalidCastException if
    ''' the stored record is of another type.
    ''' </summary>
    Public Overloads ReadOnly Property ActiveRecord(ByVal idx As Integer) As MailServerConfigRO
        Get
            Return DirectCast(MyBase.ActiveRecord(idx), MailServerConfigRO)
        End Get
    End Property

End Class

End Namespace
