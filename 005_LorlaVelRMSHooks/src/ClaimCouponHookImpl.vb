' Hook deriving from BaseHookImpl; its HookInitialization handler does nothing.
Imports LorlaVel.VSFramework

Partial Public Class ClaimCouponHookImpl
    Inherits BaseHookImpl

    Private Sub Init() Handles Me.HookInitialization

    End Sub
End Class
