Imports MELRANIX.WinsForm.Common

Namespace Main
    ''' <summary>
    ''' Sends the composed e-mail to one test address. Only what MainForm calls stands here; the
    ''' form itself belongs to the test e-mail issue.
    ''' </summary>
    Public Class SendTestEmailForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

        Public m_objform As MainForm

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New(session)
        End Sub
    End Class
End Namespace
