' Runs at the start of each transaction. The first call in the process initializes the connector
' and its settings, enables visual styles and hooks button configuration to registration
' notifications. Every call that gets past the early exit then insists on valid database settings,
' checks the database version, registers the client if it is enabled but offline, and may show the
' find-customer prompt. The shared CompletingTransaction flag makes the call after that prompt
' return at once.
Imports System.Threading

Imports lorlaVel.Utilities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Dialogs
Imports LorlaVel.VSFramework.Base.Data
Imports LorlaVel.VSFramework.Logging
Imports PCR = LorlaVel.POSConnector.RMS

Public Class InitializeTransactionHookImpl
	Inherits BaseHookImpl

	''' <summary>
	''' Shared so one-time setup runs once per process; it is cleared even when setup threw, so
	''' failed setup is not retried.
	''' </summary>
	Private Shared firstCall As Boolean = True

	Public Sub New(session As Object)
		MyBase.New(PCR.CompositeRoot.Client, session)
	End Sub

	Public Function Process() As Boolean
		InitializeTransInfo()
		' The flag is set by the print-receipt hook and after the find-customer prompt below.
		' The next call only clears it and returns.
		If CompletingTransaction Then
			CompletingTransaction = False
			Return True
		End If

		Try
			Dim startTime As DateTime = Date.Now
			If firstCall Then
				Try
					Connector.Initialize()

					ConnectorSettings.Initialize("POS Connector for RMS v" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
					' The client of the process was made before; it goes on with the settings just loaded.
					LoyaltyClient.UpdateSettings(ConnectorSettings.Current)
					Application.EnableVisualStyles()
					Application.SetCompatibleTextRenderingDefault(False)
				Catch ex As Exception
					Logger.LogException(LogCategory.Application, ex, "InitializeTransactionHook")
					' An InvalidOperationException is only logged; any other exception also warns
					' that themes will not be applied.
					If TypeOf (ex) IsNot InvalidOperationException Then
						RMSHelpers.DisplayMessageBox("lorlaVel Hook Initialization Error", "lorlaVel was not notified on the first transaction - Windows Themes will not be applied to lorlaVel windows.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					End If
				End Try
				' Outside the inner Try, so the subscription is made even when initialization
				' failed.
				LoyaltyClient.SubscribeToRegisterNotifications(New EventHandler(Of ConnectorRegisteredEventArgs)(AddressOf POSButtonConfig.ConfigureButtons))
				firstCall = False
			End If

			' The configuration dialog reopens until the settings validate; Cancel warns, disables
			' the hooks and returns.
			While Not DataConnector.Current.ValidateSettings()
				Using frm As Form = New SqlConfiguration()
					If RMSHelpers.DisplayDialog(frm) = DialogResult.Cancel Then
						RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Database is not configured. lorlaVel POS Connector is disabled.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						RMSHelpers.HooksDisabledForDbVersion = True
						Return True
					End If
				End Using
			End While

			If Not RMSHelpers.IsDbVersionCurrent() Then
				RMSHelpers.HooksDisabledForDbVersion = True
				Return True
			End If
			' Cleared only after both the settings and version checks pass.
			RMSHelpers.HooksDisabledForDbVersion = False

			If LoyaltyClient.Enabled AndAlso Not LoyaltyClient.Online Then
				' Blocks until registration finishes, since Process itself is synchronous.
				AsyncHelper.RunSync(Function() LoyaltyClient.RegisterAsync(RMSHelpers.GetNativeRMSParentWindow(), CancellationToken.None))
			End If

			If LoyaltyClient.EnabledAndOnline AndAlso LoyaltyClient.Settings.FindCustomerOnInitializeTransaction Then
				ShowFindCustomer(False, False)
				CompletingTransaction = True
			End If

			LogProcessTime("InitializeTransactionHook", startTime)

		Catch ex As Exception
			Logger.LogException(LogCategory.Application, ex, "InitializeTransactionHook")
			RMSHelpers.DisplayMessageBox("lorlaVel Hook Initialization Error", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try

		Return True
	End Function
End Class
