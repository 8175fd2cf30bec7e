' Runs the coupon hook: unless hooks are disabled, it shows the coupon dialog with its manager
' flag set from the session's cashier, then hands focus back to the POS.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Dialogs

Public Class ApplyCouponHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean

        ' A disabled hook still reports True.
        If CheckForDisabledHooks() Then Return True

        Using form As New ApplyCoupons(LoyaltyClient)

            form.IsManager = POSConnector.RMS.RMSHelpers.CashierIsManager(New POSConnector.RMS.RMSWrappers.POSSession(Session))

            POSConnector.RMS.RMSHelpers.DisplayDialog(form)
            POSConnector.RMS.RMSHelpers.SetFocusToRMS()
        End Using
        Return True
    End Function

End Class
