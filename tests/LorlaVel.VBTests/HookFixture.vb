Imports LorlaVel.POSConnector.Core
Imports LorlaVel.Tests
Imports LorlaVel.VSFramework.Base.Data
Imports lorlaVel.Utilities
Imports Xunit

''' <summary>
''' What the VB hooks run against: the loyalty services stand-in, connector settings of a locked
''' device in a settings folder of this test process, and the RMS database on PostgreSQL with the
''' connector's schema. The process has one loyalty client (CompositeRoot.Client), made on the
''' first hook from these settings.
''' </summary>
Public Class HookFixture
    Implements IDisposable

    Public Const Collection As String = "VB hooks"

    Public ReadOnly Service As LoyaltyServiceFixture

    Public Sub New()
        TestEnvironment.Init()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(TestEnvironment.HooksKey).Close()
        Db = New DatabaseFixture()

        Service = New LoyaltyServiceFixture()
        ConnectorSettings.Initialize("VB hook tests")
        Dim settings = ConnectorSettings.Current
        settings.LoginDomain = LoyaltyServiceFixture.LoginDomain
        settings.DeviceKey = LoyaltyServiceFixture.DeviceKey
        settings.AccessKey = New EncryptDecrypt().EncryptData(LoyaltyServiceFixture.AccessKey)
        settings.OverrideDomainUrl = Service.BaseUrl
        settings.OverrideLegacyUrl = "http://127.0.0.1:" & (Service.Port + 1)
        settings.Save()
    End Sub

    Public ReadOnly Db As DatabaseFixture

    ''' <summary>Database settings as the settings dialog takes them; a blank server leaves them invalid.</summary>
    Public Shared Sub SetDatabaseSettings(Optional server As String = DatabaseFixture.Server)
        Dim current = DataConnector.Current.DataAccessFactory.CurrentSettings
        current.Server = server
        current.Database = DatabaseFixture.Database
        current.UserName = DatabaseFixture.UserName
        current.ReadablePassword = DatabaseFixture.Password
        current.Save()
    End Sub

    ''' <summary>
    ''' Before each test: valid database settings, hooks enabled, and the core hook entries that
    ''' HookInstall writes.
    ''' </summary>
    Public Sub BeforeEachTest()
        SetDatabaseSettings()
        LorlaVel.POSConnector.RMS.RMSHelpers.HooksDisabledForDbVersion = False
        Call New LorlaVel.RMSHooks.HookAdmin(AddressOf _log.Add).SetCoreHooks()
    End Sub

    Private ReadOnly _log As New List(Of String)

    Public ReadOnly Property Client As ILoyaltyClient
        Get
            Return LorlaVel.POSConnector.RMS.CompositeRoot.Client
        End Get
    End Property

    ''' <summary>The client registered with the service, as after the first new transaction.</summary>
    Public Function OnlineClient() As ILoyaltyClient
        If Not Client.Online Then AsyncHelper.RunSync(Function() Client.RegisterAsync())
        Return Client
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Service.Dispose()
    End Sub
End Class

<CollectionDefinition(HookFixture.Collection)>
Public Class HookCollection
    Implements ICollectionFixture(Of HookFixture)
End Class
