Imports Infrastructure.Web.UI.ScreenMessage

Namespace Common.Message
    ''' <summary>
    ''' The main program's part of the message helper that 001 holds (that file and its
    ''' MessageList are compiled into this assembly too, reading MELRANIX.WinsForm.Message and
    ''' MELRANIX.WinsForm.CommonLabel).
    ''' </summary>
    Partial Public Class MessageHelper
        ''' <summary>
        ''' The message type the import screens pass for an error.
        ''' </summary>
        Public Const SCRMSG_ERROR As ScreenMessageType = ScreenMessageType.Error
    End Class
End Namespace
