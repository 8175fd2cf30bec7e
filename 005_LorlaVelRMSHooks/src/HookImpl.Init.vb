' Hook partial deriving from BaseHookImpl; the HookInitialization handler runs no code.
Imports System.Data.SqlClient
Imports lorlaVel.Objects
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing

Partial Class HookImpl
	Inherits BaseHookImpl

    Private Sub Init() Handles Me.HookInitialization

    End Sub


End Class
