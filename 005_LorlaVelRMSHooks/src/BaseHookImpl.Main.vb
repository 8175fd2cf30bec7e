Imports lorlaVel.Utilities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.Core.Extensions
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.HookProcessing

''' <summary>
''' Main part of the base of the VB hooks. It stands on 006's BaseHook, which holds the session,
''' the loyalty client and the shared helpers; this part adds what the VB hooks call besides.
''' </summary>
Partial Public MustInherit Class BaseHookImpl
    Inherits BaseHook

    ''' <summary>
    ''' Handled by hooks that add setup of their own (Handles Me.HookInitialization).
    ''' </summary>
    Public Event HookInitialization()

    Protected Sub New(ByVal client As ILoyaltyClient, ByVal session As Object)
        MyBase.New(client, session)
    End Sub

    ''' <summary>
    ''' For hooks made without a session, on the client of the process.
    ''' </summary>
    Protected Sub New()
        MyBase.New(CompositeRoot.Client, Nothing)
    End Sub

    ''' <summary>
    ''' The form the VB hooks call with two flags; every caller passes False for both, which is
    ''' the find-customer dialog of the base.
    ''' </summary>
    Protected Overloads Function ShowFindCustomer(ByVal showCustomerView As Boolean, ByVal requireCustomer As Boolean) As DialogResult
        Return ShowFindCustomer()
    End Function

    ''' <summary>
    ''' The customer about to be selected replaces the loaded one, so the loaded customer is
    ''' dropped before the change.
    ''' </summary>
    Protected Sub BeforeCustomerChanged(ByVal sender As Object, ByVal e As BeforeCustomerChangeEventArgs)
        GetTransInfo().LoadedCustomer = Nothing
    End Sub

    ''' <summary>
    ''' The chosen customer becomes the loaded customer of the transaction; its loyalty record
    ''' becomes the client's current customer and the customer of the RMS transaction.
    ''' </summary>
    Protected Sub CustomerChanged(ByVal sender As Object, ByVal e As CustomerChangedEventArgs)
        GetTransInfo().LoadedCustomer = e.Customer
        LoyaltyClient.SetCurrentCustomer(AsyncHelper.RunSync(Function() e.Customer.ToCustomerAsync(LoyaltyClient)))
        CustomerMapping.SetCustomerToTransaction(Session, LoyaltyClient, LoyaltyClient.CurrentCustomer)
    End Sub

End Class
