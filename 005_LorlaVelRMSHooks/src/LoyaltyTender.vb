' Lets the user choose how much loyalty credit to put toward a transaction, for a sale or a
' return. The caller sets TransactionTotal and LoyaltyAvailable, and may also set LoyaltyApplied
' and Customer, before the form loads. Load proposes an amount and shows all three values. The
' Validating handler parses the entered text into the same field that the caller reads back
' through LoyaltyApplied. The progress helpers move their work onto the UI thread, so background
' code can show status text safely.
Imports LorlaVel.VSFramework.OrderProcessing
Imports System.ComponentModel

Public Class LoyaltyTender

    Private _customer As Customer

    Private _transTotal As Decimal
    Public Property TransactionTotal() As Decimal
        Get
            Return _transTotal
        End Get
        Set(ByVal value As Decimal)
            _transTotal = value
        End Set
    End Property

    Private _loyaltyAvailable As Decimal
    Public Property LoyaltyAvailable() As Decimal
        Get
            Return _loyaltyAvailable
        End Get
        Set(ByVal value As Decimal)
            _loyaltyAvailable = value
        End Set
    End Property

    Private _loyaltyApplied As Decimal
    Public Property LoyaltyApplied() As Decimal
        Get
            Return _loyaltyApplied
        End Get
        Set(ByVal value As Decimal)
            _loyaltyApplied = value
        End Set
    End Property

    Public WriteOnly Property Customer() As Customer
        Set(ByVal value As Customer)
            _customer = value
        End Set
    End Property

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' When called from another thread, it invokes its own delegate on the UI thread, which then
    ''' takes the Else branch. It does nothing once the form is disposing or disposed.
    ''' </summary>
    Private Sub ShowProgressBarImpl(ByVal msg As String)
        'If not disposed or disposing
        If Not (Me.Disposing Or Me.IsDisposed) Then
            If Me.InvokeRequired Then
                Me.Invoke(ShowProgressBar, New Object() {msg})
            Else
                Me.progbarStatus.Visible = True
                Me.progbarStatus.Enabled = True
                Me.lblStatus.Text = msg
                Me.lblStatus.Visible = True
            End If
        End If
    End Sub
    Delegate Sub ShowProgressBarDelegate(ByVal msg As String)
    ''' <summary>
    ''' Delegate fields bound to the Impl methods, so that Invoke can call back into them.
    ''' </summary>
    Private ShowProgressBar As New ShowProgressBarDelegate(AddressOf Me.ShowProgressBarImpl)

    Private Sub HideProgressBarImpl()
        'If not disposed or disposing
        If Not (Me.Disposing Or Me.IsDisposed) Then
            If Me.InvokeRequired Then
                Me.Invoke(HideProgressBar)
            Else
                Me.progbarStatus.Visible = False
                Me.progbarStatus.Enabled = False
                Me.lblStatus.Text = ""
                Me.lblStatus.Visible = False
            End If
        End If
    End Sub
    Delegate Sub HideProgressBarDelegate()
    Private HideProgressBar As New HideProgressBarDelegate(AddressOf Me.HideProgressBarImpl)

    Private Sub UpdateProgressBarImpl(ByVal msg As String)
        'If not disposed or disposing
        If Not (Me.Disposing Or Me.IsDisposed) Then
            If Me.InvokeRequired Then
                Me.Invoke(UpdateProgressBar, New Object() {msg})
            Else
                Me.lblStatus.Text = msg
            End If
        End If
    End Sub
    Delegate Sub UpdateProgressBarDelegate(ByVal msg As String)
    Private UpdateProgressBar As New UpdateProgressBarDelegate(AddressOf Me.UpdateProgressBarImpl)

    Private Sub txtLoyaltyApplied_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtLoyaltyApplied.Validating

        ' NumberStyles.Any allows parentheses, so the "(20.00)" shown for a return parses back to
        ' -20. The parsed value goes straight into _loyaltyApplied, even when a later check
        ' rejects it.
        If Not Decimal.TryParse(txtLoyaltyApplied.Text, System.Globalization.NumberStyles.Any, Nothing, _loyaltyApplied) Then
            e.Cancel = True
            errInvalidNumber.SetError(txtLoyaltyApplied, "Invalid dollar amount.")
        Else
            ' For a sale, the applied amount must be from 0 up to the smaller of the available
            ' credit and the total. For example, with a total of 50 and 30 available, 0 to 30 is
            ' accepted.
            If _transTotal >= 0 Then
                If _loyaltyApplied < 0 Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, "Applied loyalty dollar amount cannot be less than zero.")
                ElseIf _loyaltyApplied > _loyaltyAvailable Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, String.Format("Cannot apply more than the available loyalty dollars {0:C}", _loyaltyAvailable))
                ElseIf _loyaltyApplied > _transTotal Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, String.Format("Cannot apply more than the total transaction amount {0:C}", _transTotal))
                Else
                    errInvalidNumber.SetError(txtLoyaltyApplied, "")
                End If
            Else
                ' For a return, the total is negative and the applied amount must lie between it
                ' and 0. For example, with a total of -20, -20 to 0 is accepted.
                If _loyaltyApplied > 0 Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, "Applied loyalty dollar amount cannot be greater than zero for a return.")
                ElseIf _loyaltyApplied < _transTotal Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, String.Format("Cannot more than the total transaction amount {0:C}", _transTotal))
                Else
                    errInvalidNumber.SetError(txtLoyaltyApplied, "")
                End If
            End If
        End If
    End Sub

    Private Sub LoyaltyTender_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Zero means no amount was supplied, so the form proposes as much as can be used. Sale:
        ' total 50, available 30 gives 30. Return: total -20, available 30 gives -20.
        If _loyaltyApplied = 0 Then
            _loyaltyApplied = Math.Min(_loyaltyAvailable, _transTotal)
        End If

        ' Negative amounts are shown in parentheses, for example -20 as "(20.00)".
        txtTransAmount.Text = _transTotal.ToString("0.00;(0.00)")
        txtLoyaltyAvailable.Text = _loyaltyAvailable.ToString("0.00;(0.00)")
        txtLoyaltyApplied.Text = _loyaltyApplied.ToString("0.00;(0.00)")

    End Sub

    Private Sub txtLoyaltyApplied_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoyaltyApplied.TextChanged
        ' Apply stays disabled while the box is empty.
        btnApply.Enabled = txtLoyaltyApplied.Text.Length > 0
    End Sub

    Private Sub txtLoyaltyApplied_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoyaltyApplied.Enter
        ' Selects the whole entry so that typing replaces the proposed amount.
        txtLoyaltyApplied.SelectAll()
    End Sub

End Class
