' Hook deriving from BaseHookImpl whose HookInitialization handler is empty.
Imports LorlaVel.VSFramework

Partial Public Class DefaultOptionsHookImpl
    Inherits BaseHookImpl

    Private Sub Init() Handles Me.HookInitialization

    End Sub
End Class
