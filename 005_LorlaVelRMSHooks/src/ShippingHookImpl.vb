' Vets an RMS transaction before shipping is added to it. Process runs ProcessShippingHookAsync
' synchronously and then gives focus back to RMS. ProcessShippingHookAsync confirms once per
' process that the shipping-service and sales-tax products exist, makes sure a lorlaVel customer
' is loaded, and blocks empty orders and cashiers who lack the tax privilege. SetShipTo stores the
' order's ship-to address and loads it into the RMS customer. SetShipping replaces any shipping
' line, clears tax on the other lines and adds the shipping charge. All of these share the
' session, the loyalty client and the transaction info from the base hook.
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.RMSWrappers
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper
Imports LorlaVel.VSFramework.OrderProcessing
Imports lorlaVel.Utilities

Public Class ShippingHookImpl
    Inherits LorlaVel.POSConnector.RMS.HookProcessing.BaseHook

    ''' <summary>
    ''' Shared by every instance for the life of the process and set only once both products are
    ''' found, so the two database lookups repeat until they succeed and are skipped after that. It
    ''' is never reset, so a product removed later is reported by SetShipping when the shipping
    ''' entry can't be created.
    ''' </summary>
    Private Shared shippingItemsValidated As Boolean = False

    ''' <summary>
    ''' The base hook gets CompositeRoot.Client along with the RMS session.
    ''' </summary>
    Public Sub New(ByVal session As Object)
        MyBase.New(CompositeRoot.Client, session)
    End Sub

    Public Function Process() As Boolean
        ' Blocks the calling thread until the async check finishes, because the hook entry point
        ' returns a plain Boolean.
        Dim bResult = AsyncHelper.RunSync(Function() ProcessShippingHookAsync())
        ' Runs whatever the result, so focus goes back to RMS after any message box or
        ' find-customer dialog the check showed.
        RMSHelpers.SetFocusToRMS()
        Return bResult
    End Function

    ''' <summary>
    ''' Does nothing unless the order is a shipping package. It reuses the stored address with the
    ''' same lorlaVel id, then an identical address of the same customer, and creates a new one only
    ''' when neither exists.
    ''' </summary>
    Private Sub SetShipTo(ByVal customerId As Integer, ByVal addr As ShippingAddress)
        If GetTransInfo().PackageType <> OrderPackage.PackageType.Shipping Then
            Exit Sub
        End If

        Dim dbMapper = DBEntityMapper.GetMapper(Of VSFShippingAddress)()
        ' A hit by lorlaVel id is updated in place with the incoming fields below.
        Dim vsfAddr As VSFShippingAddress = dbMapper.LoadByLorlaVelId(addr.Id)
        If vsfAddr Is Nothing Then
            ' Matching on content avoids saving a second copy of an address the customer already
            ' has under another or no lorlaVel id.
            Dim addresses = dbMapper.Search(Of VSFShippingAddress)("CustomerId", customerId)
            If addresses IsNot Nothing Then
                For Each existing In addresses
                    If CompareAddresses(existing, addr) Then
                        vsfAddr = existing
                        Exit For
                    End If
                Next
            End If
        End If
        ' Reached only when neither lookup matched. Only the new record gets the customer id here,
        ' so a reused record keeps its own.
        If vsfAddr Is Nothing Then
            vsfAddr = New VSFShippingAddress
            vsfAddr.CustomerId = customerId
        End If

        ' On a content match this only changes LorlaVelId. For example, a stored address with
        ' another lorlaVel id takes addr.Id, so the next call finds it by id instead of by search.
        vsfAddr.Name = VSFShippingAddress.BuildName(addr.FirstName, addr.LastName)
        vsfAddr.CompanyName = addr.CompanyName
        vsfAddr.Address1 = addr.Address1
        vsfAddr.Address2 = addr.Address2
        vsfAddr.City = addr.City
        vsfAddr.State = addr.State
        vsfAddr.Zip = addr.ZipCode
        vsfAddr.Country = addr.Country
        vsfAddr.LorlaVelId = addr.Id
        dbMapper.Save(vsfAddr)

        ' Runs after Save, so the record the transaction loads by LocalId holds the fields just
        ' written.
        Me.Session.Transaction.Customer.LoadShipToAddress(vsfAddr.LocalId)
    End Sub

    ''' <summary>
    ''' Field-by-field equality, with the name built as SetShipTo builds it. Because VB string
    ''' comparison treats Nothing and an empty string as equal, a missing field matches an empty
    ''' one.
    ''' </summary>
    Private Function CompareAddresses(ByVal vsfAddr As VSFShippingAddress, ByVal addr As ShippingAddress) As Boolean
        If vsfAddr.Name <> VSFShippingAddress.BuildName(addr.FirstName, addr.LastName) Then
            Return False
        End If

        If vsfAddr.CompanyName <> addr.CompanyName Then
            Return False
        End If

        If vsfAddr.Address1 <> addr.Address1 Then
            Return False
        End If

        If vsfAddr.Address2 <> addr.Address2 Then
            Return False
        End If

        If vsfAddr.City <> addr.City Then
            Return False
        End If

        If vsfAddr.State <> addr.State Then
            Return False
        End If

        If vsfAddr.Zip <> addr.ZipCode Then
            Return False
        End If

        If vsfAddr.Country <> addr.Country Then
            Return False
        End If

        Return True
    End Function

    Private Sub SetShipping()
        'remove all shipping entries already on the order
        For Each trx As Object In Me.Session.Transaction.Entries
            ' Lines with zero quantity are left untouched.
            If trx.QuantityPurchased <> 0 Then
                ' The trimmed lookup code is compared case-insensitively with the configured ship
                ' service code, so a shipping line from an earlier run is removed instead of a
                ' second one being added beside it.
                If String.Compare(trx.Item.LookupCode.Trim(), Me.LoyaltyClient.DeviceSettings.ShipServiceLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                    Me.RemoveEntry(trx)

                'disable taxing on the remaining taxable entries
                ElseIf trx.Taxable Then
                    ' A failure is reported but the loop goes on to the remaining lines, so the
                    ' order can end up with some lines still taxed.
                    Dim status As Integer = trx.SetTaxable(False)
                    Select Case status
                        Case StatusCodes.Success
                            'do nothing
                        Case StatusCodes.PrivilegeRequired
                            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", _
                                                         "Cashier privilege to change tax is required to use lorlaVel Shipping.", _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxIcon.Error)
                        Case Else
                            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", _
                                                         String.Format("Unable to change tax setting.  Status: {0}", status), _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxIcon.Error)
                    End Select
                End If
            End If
        Next

        'add the shipping charge as an entry
        Dim shipTrx As Object = Me.CreateEntryIfNeeded(Me.LoyaltyClient.DeviceSettings.ShipServiceLookupCode, 1, GetTransInfo.ShippingPrice.ShippingCharge)

        If shipTrx Is Nothing Then
            Dim msg As Object = String.Format("Product {0} was removed from RMS.  {0} must be created in RMS to track shipping charges before shipping can be processed.", Me.LoyaltyClient.DeviceSettings.ShipServiceLookupCode)
            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            'shipping price is never a sale price
            shipTrx.PriceSource = LorlaVel.POSConnector.RMS.RMSWrappers.POSTransactionEntry.PriceSourceCode.CashierSet
        End If
    End Sub

    'Return true to call original after event
    Private Async Function ProcessShippingHookAsync() As Task(Of Boolean)
        ' On a bad database version the original event goes ahead with no shipping checks.
        If RMSHelpers.CheckForInvalidDbVersion() Then Return True

        If shippingItemsValidated = False Then
            'verify that all products that are used in shipping hook are present in RMS
            Dim dbProductMapper = DBEntityMapper.GetMapper(Of RMSProduct)()
            Dim ship As RMSProduct = dbProductMapper.LoadByBusinessKey(Me.LoyaltyClient.DeviceSettings.ShipServiceLookupCode)
            If ship Is Nothing Then
                Dim msg As Object = String.Format("Product {0} must be created in RMS to track shipping charges before shipping can be processed.", Me.LoyaltyClient.DeviceSettings.ShipServiceLookupCode)
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returning False keeps the original after-event from running.
                Return False
            End If

            Dim tax As RMSProduct = dbProductMapper.LoadByBusinessKey(Me.LoyaltyClient.DeviceSettings.SalesTaxLookupCode)
            If tax Is Nothing Then
                Dim msg As Object = String.Format("Product {0} must be created in RMS to track shipping taxes before shipping can be processed.", Me.LoyaltyClient.DeviceSettings.SalesTaxLookupCode)
                RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            shippingItemsValidated = True
        End If

        'make sure a customer has already been set
        If Me.LoyaltyClient.CurrentCustomer Is Nothing AndAlso Me.Session.Transaction.Customer.Id <> 0 Then
            Dim res = Me.ResolveCustomer(Me.Session.Transaction.Customer.AccountNumber)
            ' CloseAppOrder lets the original event run without the remaining checks.
            If res.Status = CustomerResolution.ResolutionStatus.CloseAppOrder Then Return True

            If res.Status = CustomerResolution.ResolutionStatus.Resolved Then
                Me.LoyaltyClient.SetCurrentCustomer(res.Customer)

                'update transinfo customer id
                GetTransInfo.RMSCustomerId = Me.Session.Transaction.Customer.Id
                ' Re-runs every check from the top now that the customer is set.
                Return Await ProcessShippingHookAsync()
            Else
                ' Unresolved, so the cashier picks a customer. OK re-runs the checks and Cancel
                ' lets the original event run. Any other result falls through to the order checks
                ' below.
                Dim res1 = Me.ShowFindCustomer()
                If res1 = DialogResult.Cancel Then
                    Return True
                ElseIf res1 = DialogResult.OK Then
                    Return Await ProcessShippingHookAsync()
                End If
            End If
        ElseIf Me.LoyaltyClient.CurrentCustomer Is Nothing Then
            MessageBox.Show("You must first select a customer using the lorlaVel Find Customer button before selecting shipping.", "lorlaVel POS Connector for RMS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If Me.Session.Transaction.Entries.Count = 0 Then
            MessageBox.Show("You must have at least one product on the order before before selecting shipping.", "lorlaVel POS Connector for RMS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        'Check for sales privilege
        If Not Me.Session.Cashier.HasPrivilege(POSCashier.Privileges.ChangeTaxFlag) Then
            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", _
                "You must have the privilege to set taxing information when shipping an order.", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

End Class
