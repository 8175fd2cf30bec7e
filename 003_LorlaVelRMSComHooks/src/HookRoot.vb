Imports LorlaVel.POSConnector.Core

Public Class HookRoot
    ''' <summary>
    ''' The process's one loyalty client (CompositeRoot.Client), shared with 006 and the VB hooks.
    ''' </summary>
    Public Shared ReadOnly LoyaltyClient As ILoyaltyClient = LorlaVel.POSConnector.RMS.CompositeRoot.Client
End Class
