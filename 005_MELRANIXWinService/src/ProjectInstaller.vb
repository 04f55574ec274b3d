' Registers the Windows service "PR-MMM Service" to run as LocalSystem with automatic start, and
' controls it during the installer lifecycle. After install, ValidateService starts the service
' and polls until it reports Running or ServiceWaitTime seconds pass. Before uninstall or
' rollback, StopService waits for Stopped in the same way. Both helpers log failures through
' ExceptionLogger instead of throwing, so a service that will not start or stop does not abort the
' install. The service name is written out in InitializeComponent and in both helpers, and the
' three must stay identical.
Imports Infrastructure.Logging

Imports System.Configuration
Imports System.Configuration.Install

''' <summary>
''' RunInstaller(True) lets installation tools such as InstallUtil find and run this class when the
''' assembly is installed.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller
        '
        'ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.ServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        Me.ServiceProcessInstaller1.Password = Nothing
        Me.ServiceProcessInstaller1.Username = Nothing
        '
        'ServiceInstaller1
        '
        Me.ServiceInstaller1.ServiceName = "PR-MMM Service"
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub

#Region " Events "

	Public Event BeforeCommit As System.Configuration.Install.InstallEventHandler
	Public Event AfterCommit As System.Configuration.Install.InstallEventHandler

	Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
		MyBase.Install(savedState)

	End Sub

	Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
		MyBase.Commit(savedState)

	End Sub

	Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
		MyBase.Rollback(savedState)

	End Sub

	Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
		MyBase.Uninstall(savedState)

	End Sub

	Protected Overridable Sub OnBeforeCommit(ByVal savedState As IDictionary)

	End Sub

	Protected Overridable Sub OnAfterCommit(ByVal savedState As IDictionary)
		' Handlers get a new, empty InstallEventArgs, so the savedState passed in never reaches
		' them.
		RaiseEvent AfterCommit(Me, New InstallEventArgs)
	End Sub


	Private Sub BeforeCommitHandler(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs)

	End Sub

	Private Sub AfterCommitHandler(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs)

	End Sub

#End Region

#Region " Private Methods "

	''' <summary>
	''' Number of seconds the start and stop helpers keep polling. It is read again each time a loop
	''' condition is evaluated.
	''' </summary>
	Protected ReadOnly Property ServiceWaitTime() As Integer
		Get
			Return Infrastructure.InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME
		End Get
	End Property

	Protected Sub ValidateService()
		Dim startTime As Date

		Dim objController As ServiceProcess.ServiceController

		Try
			objController = New ServiceProcess.ServiceController("PR-MMM Service")

			' Only a service that is not already Running is started, so running the install again
			' on a live service does nothing here.
			If (Not IsNothing(objController)) AndAlso _
			   (objController.Status <> ServiceProcess.ServiceControllerStatus.Running) Then

				objController.Start()

				startTime = Date.Now

				' The loop polls every 2 seconds until the elapsed time exceeds the limit. With a
				' limit of 10 seconds, that is about six polls. The status tested is the one
				' refreshed before each sleep, so it can be up to 2 seconds stale.
				Do While (Date.Now.Subtract(startTime).TotalSeconds <= Me.ServiceWaitTime)

					objController.Refresh()

					System.Threading.Thread.Sleep(2000)

					If (objController.Status = ServiceProcess.ServiceControllerStatus.Running) Then Exit Do

				Loop

				' A fresh Refresh is needed because the last status in the loop was read before
				' the final sleep.
				objController.Refresh()

				If objController.Status <> ServiceProcess.ServiceControllerStatus.Running Then

					Throw New Exception("Unable to start instance service!")

				End If

			End If

		Catch ex As Exception

			' The error is only logged and the install continues, including when the service fails
			' to start within the limit.
			ExceptionLogger.WinServiceLogError("ProjectInstaller.vb", ex)

		Finally

			If (Not IsNothing(objController)) Then objController.Dispose()

		End Try

	End Sub

	Protected Sub StopService()
		Dim startTime As Date

		Dim objController As ServiceProcess.ServiceController

		Try
			objController = New ServiceProcess.ServiceController("PR-MMM Service")

			' Only a Running service is stopped. A service in any other state, such as Paused or
			' StartPending, is left as it is and no error is logged.
			If (Not IsNothing(objController)) AndAlso _
			   (objController.Status = ServiceProcess.ServiceControllerStatus.Running) Then

				objController.Stop()

				startTime = Date.Now

				Do While (Date.Now.Subtract(startTime).TotalSeconds <= Me.ServiceWaitTime)

					objController.Refresh()

					System.Threading.Thread.Sleep(2000)

					If (objController.Status = ServiceProcess.ServiceControllerStatus.Stopped) Then Exit Do

				Loop

				objController.Refresh()

				If objController.Status <> ServiceProcess.ServiceControllerStatus.Stopped Then

					Throw New Exception("Unable to stop instance service!")

				End If

			End If

		Catch ex As Exception

			ExceptionLogger.WinServiceLogError("ProjectInstaller.vb", ex)

		Finally

			If (Not IsNothing(objController)) Then objController.Dispose()

		End Try

	End Sub

#End Region

    Protected Overrides Sub OnAfterInstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnAfterInstall(savedState)

        ' The base call runs first, so AfterInstall handlers fire before the service is started.
        Me.ValidateService()

    End Sub

    Protected Overrides Sub OnBeforeUninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnBeforeUninstall(savedState)

        ' Stopping before the base uninstall means the service is no longer running when its
        ' registration is removed.
        Me.StopService()

    End Sub

	Protected Overrides Sub OnBeforeRollback(ByVal savedState As System.Collections.IDictionary)
		MyBase.OnBeforeRollback(savedState)

		' A partially installed service may already have been started by OnAfterInstall, so it is
		' stopped before the rollback undoes the install.
		Me.StopService()

	End Sub

End Class
