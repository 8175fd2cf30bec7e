' Hook class deriving from BaseHookImpl whose HookInitialization handler has an empty body.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework
Imports lorlaVel.Objects
Imports LorlaVel.VSFramework.OrderProcessing

Partial Public Class MainMenuHookImpl
	Inherits BaseHookImpl

    Private Sub Init() Handles Me.HookInitialization

    End Sub
End Class
