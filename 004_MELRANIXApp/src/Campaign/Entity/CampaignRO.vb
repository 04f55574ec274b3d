Option Strict Off
Imports System
Imports Infrastructure.Data

Namespace Campaign.Entity

    ''' <summary>
    ''' Serializable record for one row of the campaign table. The constructor binds it to that
    ''' table and to its key, and the FLD_ members carry the row's values.
    ''' </summary>
    <Serializable()> _
    Public Class CampaignRO
        Inherits ConcurrentRecordObject

        Public Shared ReadOnly RUNTYPE_CAMPAIGN_ID As String = "campaignID"

        ' static member
        Public Shared ReadOnly FN_CAMPAIGN_ID As String = "campaign_id"
        ''' <summary>
        ''' The FN_ constants are the table's column names. The constructor passes FN_CAMPAIGN_ID to
        ''' SetPrimaryKey, so a renamed key column must also change there.
        ''' </summary>
        Public Shared ReadOnly FN_CAMPAIGN_NAME As String = "campaign_name"
        Public Shared ReadOnly FN_CAMPAIGN_DESC As String = "campaign_desc"
        Public Shared ReadOnly FN_CREATE_DTTM As String = "create_dttm"
        Public Shared ReadOnly FN_EMAIL_TYPE As String = "email_type"
        Public Shared ReadOnly FN_SEND_TYPE As String = "send_type"
        Public Shared ReadOnly FN_SEND_FROM_NAME As String = "send_from_name"
        Public Shared ReadOnly FN_SEND_FROM As String = "send_from"
        Public Shared ReadOnly FN_BOUNCE_SEND_FROM As String = "bounce_send_from"
        Public Shared ReadOnly FN_REPLY_TO As String = "reply_to"
        Public Shared ReadOnly FN_HANDLING_TYPE As String = "handling_type"
        Public Shared ReadOnly FN_EMAIL_SUBJECT As String = "email_subject"
        Public Shared ReadOnly FN_EMAIL_CONTENT As String = "email_content"
        Public Shared ReadOnly FN_IGNORE_OPT_OUT As String = "ignore_opt_out"
        Public Shared ReadOnly FN_SUCCESS_COUNT As String = "success_count"
        Public Shared ReadOnly FN_FAIL_COUNT As String = "fail_count"
        ' Fields
        Public FLD_CAMPAIGN_ID As String
        ''' <summary>
        ''' CampaignHandler reads FLD_CAMPAIGN_ID to build a campaign's mail-list table name, so it
        ''' must be set before those calls.
        ''' </summary>
        Public FLD_CAMPAIGN_NAME As String
        Public FLD_CAMPAIGN_DESC As String
        ''' <summary>
        ''' This field is typed Object, unlike the text fields, so it can take a date value without
        ''' conversion.
        ''' </summary>
        Public FLD_CREATE_DTTM As Object
        Public FLD_EMAIL_TYPE As String
        Public FLD_SEND_TYPE As String
        Public FLD_SENDER_NAME As String
        Public FLD_SEND_FROM As String
        Public FLD_BOUNCE_SEND_FROM As String
        Public FLD_REPLY_TO As String
        Public FLD_HANDLING_TYPE As String
        Public FLD_EMAIL_SUBJECT As String
        Public FLD_EMAIL_CONTENT As String
        Public FLD_IGNORE_OPT_OUT As String
        ''' <summary>
        ''' The counts are also typed Object and are not converted to numbers in this class.
        ''' </summary>
        Public FLD_SUCCESS_COUNT As Object
        Public FLD_FAIL_COUNT As Object

        ''' <summary>
        ''' The table name and key must be set here. SearchCount passes the record's TableName to
        ''' the DAO, and KeyExist and FindByPK hand the record over as criteria.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyBase.m_TableName = "campaign"
            MyBase.SetPrimaryKey(FN_CAMPAIGN_ID)
        End Sub

        Public ReadOnly Property Clone() As CampaignRO
            Get
                ' CType raises InvalidCastException if the base clone is not a CampaignRO.
                Return CType(MyBase.Clone, CampaignRO)
            End Get
        End Property

    End Class 'CampaignRO

End Namespace
