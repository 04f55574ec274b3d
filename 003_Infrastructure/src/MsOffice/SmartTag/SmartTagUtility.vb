Namespace MsOffice.SmartTag

    Public Class SmartTagUtility

        ''' <summary>
        ''' Key under which the smart tag session object is kept in a state bag.
        ''' </summary>
        Public Shared SESS As String = "__STAG_APPSESSION"   ' Key for SmartTagSession in a status bag
        Public Shared URI As String = "urn:schemas-zenritor-com-hk:stags#"

    End Class

End Namespace
