' Toggles a gift-card tender flag on the shared transaction info, but only if hooks are not
' disabled and gift processing is enabled. Past the disabled-hooks check, focus goes back to RMS
' on every path.
Imports LorlaVel.POSConnector.RMS

Public Class GiftCardTenderHookImpl 
    Inherits BaseHookImpl 

    Public Sub New(session As Object)
        MyBase.New(CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then Return True

        Try

            If Not LoyaltyClient.Settings.GiftEnabled Then
                MessageBox.Show("lorlaVel Gift processing is not enabled.", ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                RMSHelpers.SetFocusToRMS()
                Return True
            End If


            ' Each call flips the flag, so a second call undoes the first. Process returns False
            ' only when an exception is caught.
            GetTransInfo.GiftCardTender = Not GetTransInfo.GiftCardTender
            RMSHelpers.SetFocusToRMS()
            Return True
        Catch ex As Exception
            MessageBox.Show("Unable to get tender gift cards. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return False
        End Try
    End Function

End Class
