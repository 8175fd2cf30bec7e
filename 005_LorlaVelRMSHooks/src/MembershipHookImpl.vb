' Overrides Initialize only to pass the transaction info to the base implementation.
Imports LorlaVel.VSFramework
Imports LorlaVel.POSConnector.Core

Partial Public Class MembershipHookImpl
	Inherits BaseHookImpl

	Public Overrides Sub Initialize(transInfo As POSTransInfo)
		MyBase.Initialize(transInfo)
	End Sub

End Class
