Imports Infrastructure.Resource

Namespace Application
    ''' <summary>
    ''' No explicit values are given, so Enquire is zero and an unset mode means Enquire.
    ''' </summary>
    Public Enum AppAccessMode
        Enquire
        EditCurrent
        CorrectHistory
    End Enum

    ''' <summary>
    ''' A launch failure is reported through the False result rather than an exception in the
    ''' contract, so callers must check it.
    ''' </summary>
    Public Interface ICallableApplication
        ''' <summary>
        ''' Launch this application and specifies
        ''' </summary>
        ''' <param name="params">
        '''  Parameters that are given to the application
        ''' </param>
        ''' <param name="mode">
        ''' Mode that the application is launched
        ''' </param>
        ''' <returns>
        ''' Returns true if the application is launched successful;
        ''' false on fail launch.
        ''' </returns>
        ''' <remarks>
        ''' Parameters may contain a userId (which may not be 
        ''' the actuall login user) that this application should
        ''' operate. If the "userId" parameter is not given, then
        ''' the application should treat it as a login user.
        ''' </remarks>
        Function Launch(ByVal params As ParameterList, _
                        ByVal mode As AppAccessMode) As Boolean

    End Interface
End Namespace
