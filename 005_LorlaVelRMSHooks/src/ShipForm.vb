' Holds the state a shipping dialog works from: the loyalty client, customer, transaction info,
' shipping addresses and pickup locations with their default ids, and flags for loading and edits.
Imports System.ComponentModel
Imports LorlaVel.CommonControls
Imports LorlaVel.Logic
Imports LorlaVel.VSFramework
Imports LorlaVel.Utilities
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Public Class ShipForm

    ''' <summary>
    ''' Read-only and assigned only in the constructor, so it stays the same client for the object's
    ''' lifetime.
    ''' </summary>
    Private ReadOnly _client As ILoyaltyClient
    Private _customer As Customer
    Private _refreshServices As Boolean = False
    Private _customCodeControls As Dictionary(Of Integer, ComboBox)
    Private _gettingLocations As Boolean
    Private _transInfo As POSTransInfo
    Private _loading As Boolean
    Private _instructionsModified = False
    Private _changingAddress = False
    Private _shippingAddresses As List(Of ShippingAddress)
    Private _shippingDefaultId As Integer
    Private _pickupDefaultId As Integer
    Private _pickupLocations As List(Of Location)
    Private _channel As Order.Channels
    ''' <summary>
    ''' Public field that defaults to True unless a caller sets it.
    ''' </summary>
    Public IsManager As Boolean = True
    Public Property OrderLines As List(Of OrderLine)

    Public Sub New(client As ILoyaltyClient)
        ' Checks the client argument before it is stored.
        Guard.NotNull(client, "client", Nothing)

        _client = client
    End Sub
End Class
