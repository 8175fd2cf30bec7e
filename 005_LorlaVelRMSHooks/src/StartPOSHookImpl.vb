' Start-of-POS hook: passes the RMS client and session to its base, and Process always returns
' True.
Imports LorlaVel.VSFramework
Imports LorlaVel.Connectors.LoyaltyEngine
Public Class StartPOSHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean
        Return True
    End Function
End Class
