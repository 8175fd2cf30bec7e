Imports System.Threading
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.Tests
Imports lorlaVel.Utilities
Imports Xunit
Imports Legacy = LorlaVel.VSFramework.OrderProcessing

''' <summary>
''' The customer buttons of the POS (customer view, quick signup, email registration, quick edit),
''' pressed on the POS stand-in, which creates each by its ProgId.
''' </summary>
<Collection(HookFixture.Collection)>
Public Class CustomerHookTests
    ''' <summary>
    ''' This is the fixture shared across the collection; it supplies the process-wide loyalty
    ''' client and the database.
    ''' </summary>
    Private ReadOnly _hooks As HookFixture
    Private ReadOnly _output As New IO.StringWriter()
    Private ReadOnly _pos As RmsPos.Pos

    ''' <summary>
    ''' Runs before each test. It restores database settings and hook entries, clears the client's
    ''' customer so none leaks from an earlier test, then builds a store with customer 1001 and four
    ''' buttons.
    ''' </summary>
    Public Sub New(hooks As HookFixture)
        _hooks = hooks
        hooks.BeforeEachTest()
        hooks.OnlineClient().ClearCustomer()
        Dim store As New RmsPos.Store()
        store.Customers.Add(New RmsPos.Customer With {.ID = 1, .AccountNumber = "1001"})
        For Each button In {"POSConnectorHook", "QuickSignupHook", "EmailRegistrationHook", "QuickEditHook"}
            ' SequenceNumber is the count before Add, so the buttons get 0 to 3 in list order, and
            ' each Command is the hook's ProgId.
            store.Buttons.Add(New RmsPos.Button With {.SequenceNumber = store.Buttons.Count, .Caption = button, .Command = "LorlaVel.RMSComHooks." & button})
        Next
        _pos = New RmsPos.Pos(store, _output)
        _pos.Execute("start")
    End Sub

    ''' <summary>
    ''' Each key names a text box by adding "Text", so FirstName fills FirstNameText; okButton is
    ''' clicked only after every value is set.
    ''' </summary>
    Private Shared Sub Fill(form As Form, values As IDictionary(Of String, String))
        For Each pair In values
            FormDriver.Find(Of TextBox)(form, pair.Key & "Text").Text = pair.Value
        Next
        FormDriver.Find(Of Button)(form, "okButton").PerformClick()
    End Sub

    <Fact>
    Public Sub CustomerViewOpensForTheTransactionsCustomerWithTheDatabaseAndProcessingButtons()
        _pos.Execute("customer 1001")
        Dim account As String = Nothing
        Dim items As New List(Of String)

        Using driver = New FormDriver().Then(Of CustomerView)(
            Sub(f)
                ' The account and toolbar captions are copied while the form is open, because they
                ' are asserted after it has closed.
                account = f.AccountNumber
                items.AddRange(FormDriver.Find(Of ToolStrip)(f, "toolStrip").Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                ' A person closes the screen once it has loaded the customer; the coupons come last.
                Dim coupons = FormDriver.Find(Of DataGridView)(f, "couponGrid")
                ' Polls every 50 ms and closes the view only once couponGrid has rows, so the
                ' customer and coupons have loaded; the timer is disposed first so it cannot tick
                ' again.
                Dim closer As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler closer.Tick, Sub()
                                            If coupons.Rows.Count = 0 Then Return
                                            closer.Dispose()
                                            f.Close()
                                        End Sub
                closer.Start()
            End Sub)
            _pos.Execute("button POSConnectorHook")
            Assert.True(driver.Done)
        End Using

        Assert.Equal("1001", account)
        Assert.Contains("Configure Database", items)
        Assert.Contains("Disable lorlaVel", items)
        ' This line shows POS created the hook by ProgId and that Process returned True.
        Assert.Contains("POSConnectorHook: LorlaVel.RMSComHooks.POSConnectorHook.Process -> True", _output.ToString())
    End Sub

    <Fact>
    Public Sub QuickSignupSavesANewCustomerAndAttachesIt()
        Using driver = New FormDriver().Then(Of QuickSignup)(Sub(f) Fill(f, New Dictionary(Of String, String) From {
                {"FirstName", "Alan"}, {"LastName", "Turing"}, {"EmailAddress", "alan@example.com"}}))
            _pos.Execute("button QuickSignupHook")
            Assert.True(driver.Done)
        End Using

        ' The new customer must appear both on the transaction and as the client's current
        ' customer, and must have been given an RMS customer id other than zero.
        Assert.Equal("Turing", POSTransInfo.Current.LoadedCustomer.LastName)
        Assert.Equal("Turing", _hooks.Client.CurrentCustomer.LastName)
        Assert.NotEqual(0, POSTransInfo.Current.RMSCustomerId)
        Assert.Contains("QuickSignupHook: LorlaVel.RMSComHooks.QuickSignupHook.Process -> True", _output.ToString())
    End Sub

    <Fact>
    Public Sub EmailRegistrationSignsUpTheCustomerGiven()
        Using driver = New FormDriver().Then(Of QuickSignup)(Sub(f) Fill(f, New Dictionary(Of String, String) From {
                {"FirstName", "Edsger"}, {"LastName", "Dijkstra"}, {"EmailAddress", "edsger@example.com"}}))
            ' The email registration button also drives the QuickSignup form, which is why the
            ' form type above is QuickSignup.
            _pos.Execute("button EmailRegistrationHook")
            Assert.True(driver.Done)
        End Using

        Assert.Equal("edsger@example.com", _hooks.Client.CurrentCustomer.EmailAddress)
        ' The RMS customer row's account number must equal the loyalty customer's Code; that is
        ' how the two records are tied together.
        Assert.Equal(_hooks.Client.CurrentCustomer.Code, CStr(_hooks.Db.Scalar("SELECT accountnumber FROM customer WHERE id = " & POSTransInfo.Current.RMSCustomerId)))
        Assert.Contains("EmailRegistrationHook: LorlaVel.RMSComHooks.EmailRegistrationHook.Process -> True", _output.ToString())
    End Sub

    <Fact>
    Public Sub QuickEditSavesTheLoadedCustomer()
        ' Customer 1001 is loaded from the service and put on the transaction, so QuickEdit has a
        ' customer to open.
        Dim ada = AsyncHelper.RunSync(Function() _hooks.Client.LegacyService.LoadCustomerByAccountNumberAsync("1001", Legacy.Customer.Entities.None, CancellationToken.None))
        POSTransInfo.Current.LoadedCustomer = ada

        Using driver = New FormDriver().Then(Of QuickEdit)(Sub(f) Fill(f, New Dictionary(Of String, String) From {{"Phone1", "555-0199"}}))
            _pos.Execute("button QuickEditHook")
            Assert.True(driver.Done)
        End Using

        ' Reloading from the service shows that the phone was saved there, not only on the local
        ' object.
        Dim saved = AsyncHelper.RunSync(Function() _hooks.Client.LegacyService.LoadCustomerByAccountNumberAsync("1001", Legacy.Customer.Entities.None, CancellationToken.None))
        Assert.Equal("555-0199", saved.Phone1)
        Assert.Equal("555-0199", POSTransInfo.Current.LoadedCustomer.Phone1)
    End Sub

    <Fact>
    Public Sub QuickEditWithoutALoadedCustomerOpensNothing()
        ' Any QuickEdit that opened would be closed at once; an empty Seen shows none opened, yet
        ' Process still reports True.
        Using driver = New FormDriver().Then(Of QuickEdit)(Sub(f) f.Close())
            _pos.Execute("button QuickEditHook")
            Assert.Empty(driver.Seen)
        End Using

        Assert.Contains("QuickEditHook: LorlaVel.RMSComHooks.QuickEditHook.Process -> True", _output.ToString())
    End Sub
End Class
