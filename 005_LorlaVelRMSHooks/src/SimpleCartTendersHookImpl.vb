' Hook deriving from BaseHookImpl; its HookInitialization handler is empty.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework

Partial Public Class SimpleCartTendersHookImpl
    Inherits BaseHookImpl

    Private Sub Initialize() Handles Me.HookInitialization
    End Sub


End Class
