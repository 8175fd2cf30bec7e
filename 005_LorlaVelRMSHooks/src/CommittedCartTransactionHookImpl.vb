Imports LorlaVel.Connectors.LoyaltyEngine
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework.OrderProcessing
Imports Microsoft.SqlServer
Partial Public Class CommittedCartTransactionHookImpl
	Inherits BaseHookImpl

End Class
