' Hook deriving from BaseHookImpl; initialization handler performs no work.
Imports LorlaVel.VSFramework
Imports lorlaVel.Objects
Imports LorlaVel.POSConnector.Core

Partial Public Class VoidItemHookImpl
    Inherits BaseHookImpl

    Private Sub Init() Handles Me.HookInitialization


    End Sub
End Class
