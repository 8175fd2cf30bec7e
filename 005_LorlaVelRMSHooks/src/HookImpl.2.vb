Imports lorlaVel.Objects
Partial Class HookImpl

End Class
