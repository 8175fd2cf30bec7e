' A dialog for entering how many loyalty dollars and points to return, each bounded by a maximum
' the caller supplies. Setting a property stores the value and also fills its text box. When OK is
' clicked, the boxes are parsed back into the same backing fields and checked against the
' maximums, and bad input keeps the dialog open. On load, the two labels take the legacy client's
' customer wording when a legacy client is returned.
Imports System.Globalization
Imports LorlaVel.POSConnector.Core

Public Class LoyaltyReturnForm
    Public Sub New(client As ILoyaltyClient)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _client = client
    End Sub

    Private ReadOnly _client As ILoyaltyClient
    Private _maximumDollars As Decimal
    Private _maximumPoints As Integer

#Region "Dollars"
    Public WriteOnly Property MaximumDollars As Decimal
        Set(ByVal value As Decimal)
            _maximumDollars = value
            ' The accrued box shows currency text, while the returned box uses plain text so that
            ' OK can parse it back with Decimal.TryParse.
            txtDollarsAccrued.Text = _maximumDollars.ToString("C")
        End Set
    End Property

    Private _returnedDollars As Decimal

    Public Property ReturnedDollars As Decimal
        Get
            Return _returnedDollars
        End Get
        Set(ByVal value As Decimal)
            _returnedDollars = value
            txtDollarsReturned.Text = _returnedDollars.ToString
        End Set
    End Property
#End Region

#Region "Points"
    Public WriteOnly Property MaximumPoints As Decimal
        Set(ByVal value As Decimal)
            ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
            _maximumPoints = CInt(value)
            txtPointsAccrued.Text = _maximumPoints.ToString
        End Set
    End Property

    Private _returnedPoints As Integer
    Public Property ReturnedPoints As Decimal
        Get
            Return _returnedPoints
        End Get
        Set(ByVal value As Decimal)
            _returnedPoints = CInt(value)
            txtPointsReturned.Text = _returnedPoints.ToString
        End Set
    End Property
#End Region

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' TryParse writes straight into the backing field, so ReturnedDollars yields the accepted
        ' entry. A negative maximum flips the allowed range: with a maximum of -5, -3 passes while
        ' 1 and -6 fail.
        If Not Decimal.TryParse(txtDollarsReturned.Text, _returnedDollars) OrElse (_maximumDollars >= Decimal.Zero AndAlso (_returnedDollars < Decimal.Zero OrElse _returnedDollars > _maximumDollars) OrElse _maximumDollars < Decimal.Zero AndAlso (_returnedDollars > Decimal.Zero OrElse _returnedDollars < _maximumDollars)) Then
            MessageBox.Show(String.Format("Dollars returned must be a decimal value between 0 and {0}.", _maximumDollars), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Setting DialogResult back to None stops the OK click from closing the form.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' The entry is parsed as an Integer, so a fractional entry such as 2.5 is rejected rather
        ' than rounded; a zero fraction such as 2.0 is still accepted.
        If Not Integer.TryParse(txtPointsReturned.Text, NumberStyles.Number, CultureInfo.CurrentCulture, _returnedPoints) OrElse (_maximumPoints >= 0 AndAlso (_returnedPoints < 0 OrElse _returnedPoints > _maximumPoints) OrElse _maximumPoints < 0 AndAlso (_returnedPoints > 0 OrElse _returnedPoints < _maximumPoints)) Then
            MessageBox.Show(String.Format("Points returned must be an integer number between 0 and {0}.", _maximumPoints), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Async Sub LoyaltyReturnForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Because the handler awaits, the form can appear with its designer labels before this
        ' call completes.
        Dim legacyClient = Await _client.GetLegacyClientAsync

        If legacyClient Is Nothing Then
            loyaltyDollarLabel.Text = "Dollars"
            loyaltyPointsLabel.Text = "Points"
        Else
            loyaltyDollarLabel.Text = legacyClient.CustomerLabels.LoyaltyDollars
            loyaltyPointsLabel.Text = legacyClient.CustomerLabels.LoyaltyPoints
        End If
    End Sub


End Class
