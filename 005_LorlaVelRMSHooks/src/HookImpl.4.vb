Imports LorlaVel.VSFramework.OrderProcessing

Partial Class HookImpl
End Class
