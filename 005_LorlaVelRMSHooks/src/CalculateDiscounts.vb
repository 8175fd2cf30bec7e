' Shows a dialog while the loyalty service calculates discounts for a prepared cart, and returns
' the outcome through DialogResult and two read-only properties. On load the request starts at
' once, and the form is either shown right away or hidden until a configured delay has passed. A
' successful result sets CalculatedCart, writes the returned token to TransInfo and closes with
' OK. Cancelling or a failure closes with Cancel; only a failure fills ErrorInformation. TransInfo
' must be set before the form loads, because the success path uses it.
Imports System.Threading
Imports lorlaVel.Connectors.LoyaltyEngine.Entities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Public Class CalculateDiscounts

    Private Const _cancelSleep As Integer = 100

    Private ReadOnly _cartCalculation As CartCalculation
    Private ReadOnly _client As ILoyaltyClient
    Private _calculatedCart As CalculatedCart
    Private _errorInformation As Exception
    Private _totalTime As Integer
    Private _result As DialogResult
    ''' <summary>
    ''' The Cancel button and the calculation request share this source, so clicking Cancel stops
    ''' the request that is already running.
    ''' </summary>
    Private _cancellationSource As New CancellationTokenSource
    Private _transInfo As POSTransInfo

    Public Sub New(client As ILoyaltyClient, cartCalculation As CartCalculation)
        InitializeComponent()
        _client = client
        _cartCalculation = cartCalculation
    End Sub

    ''' <summary>
    ''' The value is stored without a check; if it is never set, OnCompletion fails when it calls
    ''' SetToken.
    ''' </summary>
    Public WriteOnly Property TransInfo As POSTransInfo
        Set(value As POSTransInfo)
            _transInfo = value
        End Set
    End Property

    Public ReadOnly Property CalculatedCart As CalculatedCart
        Get
            Return _calculatedCart
        End Get
    End Property

    Public ReadOnly Property ErrorInformation As Exception
        Get
            Return _errorInformation
        End Get
    End Property

    Private Sub OnCompletion(response As CalculatedCart)
        _calculatedCart = response
        ' The token from the service's response replaces the transaction's token, so later
        ' requests carry it forward.
        _transInfo.SetToken(_calculatedCart.Cart.Token)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub OnError(ex As Exception)
        _errorInformation = ex
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub OnCancelled()
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        _cancellationSource.Cancel()
    End Sub

    Private Sub delayDisplayTimer_Tick(sender As Object, e As EventArgs) Handles delayDisplayTimer.Tick
        ' The form is revealed only while no result has been set; if the calculation finishes
        ' before the delay ends, the form never appears.
        If DialogResult = DialogResult.None Then
            Me.Visible = True
        End If
    End Sub

    Private Async Sub CalculateDiscounts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim url = ConnectorSettings.Current.LoyaltyCustomUrl
        ' The request starts before the visibility choice, so a hidden dialog still begins work at
        ' once.
        Dim task = _client.Service.CartResource.CalculateAsync(_cartCalculation, _cancellationSource.Token)

        If Configuration.RMSConnectorSettings.Current.DelayLoyaltyCalculationCancelDialog Then
            ' The delay is in seconds and the timer needs milliseconds; for example, 2.5 becomes
            ' 2500.
            Me.delayDisplayTimer.Interval = CInt(Configuration.RMSConnectorSettings.Current.LoyaltyCalculationCancelDelayInSeconds * 1000)
            Me.delayDisplayTimer.Enabled = True
            Me.Visible = False
        Else
            Me.Visible = True
        End If
        Try
            OnCompletion(Await task)
        Catch ex As OperationCanceledException
            OnCancelled()
        Catch ex As Exception
            OnError(ex)
        End Try
    End Sub
End Class
