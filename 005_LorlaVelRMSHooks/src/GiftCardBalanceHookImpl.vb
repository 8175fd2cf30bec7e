' Runs the gift-card balance hook. If gift processing is off, it tells the cashier and returns
' True. Otherwise it shows the gift form in balance mode. Any exception is shown in a message and
' yields False. Every path hands focus back to the POS afterwards.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core

Imports LorlaVel.POSConnector.Core.GiftForm

Public Class GiftCardBalanceHookImpl
    Inherits BaseHookImpl

    Public Sub New(session As Object)
        MyBase.New(POSConnector.RMS.CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean
        Try
            If LoyaltyClient.Settings.GiftEnabled = False Then
                MessageBox.Show("lorlaVel Gift processing is not enabled.", ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                POSConnector.RMS.RMSHelpers.SetFocusToRMS()
                Return True
            End If

            Using form As New GiftForm(LoyaltyClient)
                ' Puts the form into balance lookup before it is shown.
                form.Operation = Operations.GiftBalance
                form.ShowDialog()
            End Using

            POSConnector.RMS.RMSHelpers.SetFocusToRMS()

            Return True
        Catch ex As Exception
            MessageBox.Show("Unable to get gift card balance. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            POSConnector.RMS.RMSHelpers.SetFocusToRMS()
            Return False
        End Try
    End Function


End Class
