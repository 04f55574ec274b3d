Namespace Common
    ''' <summary>
    ''' Keys of the Message resource that Validator reads. Each is its own name, so that
    ''' MessageHelper.GetMessageText looks the text up by that name.
    ''' </summary>
    Public NotInheritable Class MessageId
        Public Const MSG0001 As String = "MSG0001"
        Public Const MSG0002 As String = "MSG0002"
        Public Const MSG0015 As String = "MSG0015"
        Public Const MSG0016 As String = "MSG0016"
        Public Const MSG0017 As String = "MSG0017"
        Public Const MSG0018 As String = "MSG0018"
        Public Const MSG0024 As String = "MSG0024"
        Public Const MSG0029 As String = "MSG0029"
        Public Const MSG0030 As String = "MSG0030"
        Public Const MSG0032 As String = "MSG0032"
        Public Const MSG0033 As String = "MSG0033"
        Public Const MSG0034 As String = "MSG0034"
    End Class

    ''' <summary>
    ''' Keys of the Message resource that MainForm reads by name.
    ''' </summary>
    Public NotInheritable Class MessageEnum
        Public Const CampaignContact As String = "CampaignContact"
        Public Const ConfirmationAttachmentPath As String = "ConfirmationAttachmentPath"
        Public Const InfoSaveSuccess As String = "InfoSaveSuccess"
        Public Const ValidationAttachmentPath As String = "ValidationAttachmentPath"
        Public Const WarningNoRecordFound As String = "WarningNoRecordFound"
    End Class
End Namespace
