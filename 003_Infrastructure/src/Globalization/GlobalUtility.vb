Imports System.Runtime.CompilerServices

Namespace Globalization
Public Class GlobalUtility
    ''' <summary>
    ''' Maps language codes to culture names; a key must match the code exactly.
    ''' </summary>
    Protected Shared m_ResMgr As New System.Resources.ResourceManager("Infrastructure.CultureMap", GetType(GlobalUtility).Assembly)

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialize all UI elements to the given culture (language)
    ''' </summary>
    ''' <param name="langCode">Culture code</param>
    ''' <param name="takeDefault">Take default language "English" when the given language code is not found</param>
    ''' <remarks>The given language code defined according to this link https://msdn.microsoft.com/en-us/library/windows/desktop/dd318693(v=vs.85).aspx</remarks>
    ''' <remarks>
    ''' Note that the string must much key in the property file (CultureMap) exactly
    ''' </remarks>
    Public Shared Sub InitCurrentLanguage(ByVal langCode As String, Optional takeDefault As Boolean = True)
        Dim cultureName As String = Nothing

        ' Nothing or an unmapped code falls back to "en-US" when takeDefault is set; otherwise the
        ' culture stays as it was.
        If langCode IsNot Nothing Then cultureName = m_ResMgr.GetString(langCode)
        If cultureName Is Nothing Then
            If takeDefault Then
                cultureName = "en-US"
            Else
                Exit Sub
            End If
        End If

        ' Only the calling thread's CurrentCulture changes, not CurrentUICulture; an unknown
        ' culture name throws CultureNotFoundException.
        If String.Compare(cultureName, System.Threading.Thread.CurrentThread.CurrentCulture.Name) <> 0 Then
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(cultureName)
        End If
    End Sub

End Class
End Namespace
