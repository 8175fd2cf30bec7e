Imports LorlaVel.VSFramework
Partial Class HookImpl

End Class
