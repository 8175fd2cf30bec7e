' Runs the find-customer hook by calling the base class's customer search with both flags False.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core
Public Class FindCustomerHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean
        ShowFindCustomer(False, False)
    End Function

End Class
