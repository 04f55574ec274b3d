' Describes one imported campaign detail row as plain string members: email, user name and thirty
' custom values, each paired with a shared FN_ constant that holds its column name. CampaignDtlRO
' and CampaignDtlExportRO both inherit from it and add their own status columns, so every member
' here is also on those rows. It derives from RecordObject, while AttachmentRO derives from
' ConcurrentRecordObject, and its constructor sets no table name.
Imports Infrastructure.Data

Namespace Campaign.Entity
#Region " Record Line Object for table ""CampaignDtl Import Table"" "
  <Serializable()> _
  Public Class CampaignDtlImportRO
    Inherits RecordObject

#Region "Column Name"
    ''' <summary>
    ''' The two named columns use lowercase names, while the layout fields for the same columns are
    ''' EMAIL and USER_NAME.
    ''' </summary>
    Public Shared ReadOnly FN_EMAIL As String = "email"
    Public Shared ReadOnly FN_USER_NAME As String = "user_name"
    ''' <summary>
    ''' Each custom constant holds CUSTOM_ plus its number in uppercase, for example FN_CUSTOM_7 is
    ''' "CUSTOM_7", the same text as the matching layout field.
    ''' </summary>
    Public Shared ReadOnly FN_CUSTOM_1 As String = "CUSTOM_1"
    Public Shared ReadOnly FN_CUSTOM_2 As String = "CUSTOM_2"
    Public Shared ReadOnly FN_CUSTOM_3 As String = "CUSTOM_3"
    Public Shared ReadOnly FN_CUSTOM_4 As String = "CUSTOM_4"
    Public Shared ReadOnly FN_CUSTOM_5 As String = "CUSTOM_5"
    Public Shared ReadOnly FN_CUSTOM_6 As String = "CUSTOM_6"
    Public Shared ReadOnly FN_CUSTOM_7 As String = "CUSTOM_7"
    Public Shared ReadOnly FN_CUSTOM_8 As String = "CUSTOM_8"
    Public Shared ReadOnly FN_CUSTOM_9 As String = "CUSTOM_9"
    Public Shared ReadOnly FN_CUSTOM_10 As String = "CUSTOM_10"
    Public Shared ReadOnly FN_CUSTOM_11 As String = "CUSTOM_11"
    Public Shared ReadOnly FN_CUSTOM_12 As String = "CUSTOM_12"
    Public Shared ReadOnly FN_CUSTOM_13 As String = "CUSTOM_13"
    Public Shared ReadOnly FN_CUSTOM_14 As String = "CUSTOM_14"
    Public Shared ReadOnly FN_CUSTOM_15 As String = "CUSTOM_15"
    Public Shared ReadOnly FN_CUSTOM_16 As String = "CUSTOM_16"
    Public Shared ReadOnly FN_CUSTOM_17 As String = "CUSTOM_17"
    Public Shared ReadOnly FN_CUSTOM_18 As String = "CUSTOM_18"
    Public Shared ReadOnly FN_CUSTOM_19 As String = "CUSTOM_19"
    Public Shared ReadOnly FN_CUSTOM_20 As String = "CUSTOM_20"
    Public Shared ReadOnly FN_CUSTOM_21 As String = "CUSTOM_21"
    Public Shared ReadOnly FN_CUSTOM_22 As String = "CUSTOM_22"
    Public Shared ReadOnly FN_CUSTOM_23 As String = "CUSTOM_23"
    Public Shared ReadOnly FN_CUSTOM_24 As String = "CUSTOM_24"
    Public Shared ReadOnly FN_CUSTOM_25 As String = "CUSTOM_25"
    Public Shared ReadOnly FN_CUSTOM_26 As String = "CUSTOM_26"
    Public Shared ReadOnly FN_CUSTOM_27 As String = "CUSTOM_27"
    Public Shared ReadOnly FN_CUSTOM_28 As String = "CUSTOM_28"
    Public Shared ReadOnly FN_CUSTOM_29 As String = "CUSTOM_29"
    Public Shared ReadOnly FN_CUSTOM_30 As String = "CUSTOM_30"
#End Region

#Region "Public Member"
    ''' <summary>
    ''' The members are public fields rather than properties and are all String, so any value held
    ''' here is text; a new instance starts with every member Nothing.
    ''' </summary>
    Public FLD_EMAIL As String
    Public FLD_USER_NAME As String
    ''' <summary>
    ''' FLD_CUSTOM_1 through FLD_CUSTOM_30 line up one-to-one by number with the FN_CUSTOM_
    ''' constants above.
    ''' </summary>
    Public FLD_CUSTOM_1 As String
    Public FLD_CUSTOM_2 As String
    Public FLD_CUSTOM_3 As String
    Public FLD_CUSTOM_4 As String
    Public FLD_CUSTOM_5 As String
    Public FLD_CUSTOM_6 As String
    Public FLD_CUSTOM_7 As String
    Public FLD_CUSTOM_8 As String
    Public FLD_CUSTOM_9 As String
    Public FLD_CUSTOM_10 As String
    Public FLD_CUSTOM_11 As String
    Public FLD_CUSTOM_12 As String
    Public FLD_CUSTOM_13 As String
    Public FLD_CUSTOM_14 As String
    Public FLD_CUSTOM_15 As String
    Public FLD_CUSTOM_16 As String
    Public FLD_CUSTOM_17 As String
    Public FLD_CUSTOM_18 As String
    Public FLD_CUSTOM_19 As String
    Public FLD_CUSTOM_20 As String
    Public FLD_CUSTOM_21 As String
    Public FLD_CUSTOM_22 As String
    Public FLD_CUSTOM_23 As String
    Public FLD_CUSTOM_24 As String
    Public FLD_CUSTOM_25 As String
    Public FLD_CUSTOM_26 As String
    Public FLD_CUSTOM_27 As String
    Public FLD_CUSTOM_28 As String
    Public FLD_CUSTOM_29 As String
    Public FLD_CUSTOM_30 As String

#End Region

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Declared without Shadows or Overrides, this property hides the base Clone by name; derived
    ''' rows call it through MyBase and cast again.
    ''' </summary>
    Public ReadOnly Property Clone() As CampaignDtlImportRO
      Get
        Return CType(MyBase.Clone(), CampaignDtlImportRO)
      End Get
    End Property
  End Class
#End Region

End Namespace
