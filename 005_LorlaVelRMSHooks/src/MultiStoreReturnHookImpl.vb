' Opens the multi-store return dialog for the current session and reports success to the caller;
' any exception is shown as an information message and gives a False result.
Imports lorlaVel.Rms.Implementation
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.RMSWrappers

Public Class MultiStoreReturnHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(HookRoot.LoyaltyClient, session)
    End Sub

    Public Function Process() As Boolean
        Try
            ' The session is cast to POSSession here, so a session of another type throws and is
            ' handled by the Catch like any other failure.
            Using multiStoreReturn As New MultiStoreReturn(LoyaltyClient, CType(Session, POSSession))
                RMSHelpers.DisplayDialog(multiStoreReturn)
            End Using

            RMSHelpers.SetFocusToRMS()
            Return True

        Catch ex As Exception
            MessageBox.Show("Unable to return. " + ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return False
        End Try

    End Function

End Class
