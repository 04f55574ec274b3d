' Starts a callable application from an instance, a Type or a type name, with parameters and an
' access mode. The name overload resolves a Type and passes it to the Type overload. That overload
' creates an instance and passes it to the instance overload, which calls the application's own
' Launch. Each step returns False instead of throwing when it cannot get a usable target.
Imports Infrastructure.Resource

Namespace Application

    Public Class AppLauncher
        Public Shared Function Launch(ByVal app As ICallableApplication, ByVal params As ParameterList, ByVal mode As AppAccessMode) As Boolean
            If app Is Nothing Then
                Return False
            End If
            Return app.Launch(params, mode)
        End Function

        Public Shared Function Launch(ByVal t As Type, ByVal params As ParameterList, ByVal mode As AppAccessMode) As Boolean
            ' A type that does not implement ICallableApplication, or a Nothing type, gives False
            ' without creating anything.
            If Not t Is Nothing AndAlso GetType(ICallableApplication).IsAssignableFrom(t) Then
                ' CreateInstance with no arguments needs a public parameterless constructor.
                Dim app As ICallableApplication = t.InvokeMember(String.Empty, System.Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Return Launch(app, params, mode)
            End If
            Return False
        End Function

        Public Shared Function Launch(ByVal programName As String, ByVal params As ParameterList, ByVal mode As AppAccessMode) As Boolean
            ' The single-argument Type.GetType returns Nothing for a name it cannot resolve, and
            ' the Type overload then gives False.
            Dim t As Type = Type.GetType(programName)
            Return Launch(t, params, mode)
        End Function

        Public Shared Function LaunchByKey(ByVal appKey As String, ByVal params As ParameterList, ByVal mode As AppAccessMode) As Boolean
            Return False
        End Function
    End Class

End Namespace
