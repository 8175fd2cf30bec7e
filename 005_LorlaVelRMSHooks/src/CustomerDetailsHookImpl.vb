' Shows a customer details dialog for the current transaction and adds two toolbar buttons to it,
' one that opens database configuration and one that turns loyalty processing off or on. Process
' builds the form, wires its events, seeds it with the transaction's account number and the
' cashier, adds both buttons and shows it modally. The toggle button's Checked state mirrors "not
' enabled and online": the Click path changes the client's state and then sets Checked, and the
' CheckedChanged handler rewrites the label and refreshes the form's status. All handlers rely on
' _customerDetailsForm, which is set only while Process runs.
Imports lorlaVel.Utilities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Dialogs
Imports LorlaVel.VSFramework.Base.Data
Imports LorlaVel.VSFramework.Logging
Imports PCR = LorlaVel.POSConnector.RMS

Public Class CustomerDetailsHookImpl
	Inherits BaseHookImpl

	''' <summary>
	''' Checked means processing is currently off, and the CheckedChanged handler derives the
	''' button's text and color from it.
	''' </summary>
	Private processingDisabledButton As ToolStripButton

	''' <summary>
	''' Assigned at the start of Process and disposed and cleared in its Finally block, so handlers
	''' that fire after the dialog closes may find it Nothing.
	''' </summary>
	Private _customerDetailsForm As CustomerDetails = Nothing

	Public Sub New(session As Object)
		MyBase.New(PCR.CompositeRoot.Client, session)
	End Sub

	Public Function Process() As Boolean
		Try
			' If any setup step throws, the Finally still disposes the form but the exception
			' propagates, so focus is not returned and nothing is returned; otherwise Process
			' always returns False.
			_customerDetailsForm = New CustomerDetails(LoyaltyClient)
			AddHandler _customerDetailsForm.BeforeSelectCustomer, New BeforeSelectCustomerEventHandler(AddressOf BeforeCustomerChanged)
			AddHandler _customerDetailsForm.CustomerChanged, New CustomerChangedEventHandler(AddressOf CustomerChanged)
			_customerDetailsForm.AccountNumber = Session.Transaction.Customer.AccountNumber
			_customerDetailsForm.CashierName = Session.Cashier.Name
			_customerDetailsForm.CashierCode = Session.Cashier.Number
			AddHandler _customerDetailsForm.ConfigurationChanged, New ConfigurationChangedEventHandler(AddressOf ConfigurationChanged)

			AddConfigureSqlButton(_customerDetailsForm)
			AddOffLineButton(_customerDetailsForm)

			' Run after both buttons are added so the form shows the client's current state before
			' it opens.
			_customerDetailsForm.UpdateProcessingStatus()

			RMSHelpers.DisplayDialog(_customerDetailsForm)

		Finally
			If _customerDetailsForm IsNot Nothing Then
				_customerDetailsForm.Dispose()
				_customerDetailsForm = Nothing
			End If
		End Try

		RMSHelpers.SetFocusToRMS()

		Return False
	End Function

	Private Sub AddOffLineButton(frm As CustomerDetails)
		processingDisabledButton = New ToolStripButton()
		processingDisabledButton.Alignment = ToolStripItemAlignment.Right
		processingDisabledButton.AutoSize = False
		processingDisabledButton.BackColor = Color.Transparent
		processingDisabledButton.ForeColor = SystemColors.ControlText
		processingDisabledButton.ImageAlign = ContentAlignment.MiddleLeft
		processingDisabledButton.ImageTransparentColor = Color.Magenta
		processingDisabledButton.Margin = New Padding(0)
		processingDisabledButton.Name = "processingDisabledButton"
		processingDisabledButton.Padding = New Padding(8, 4, 1, 4)
		processingDisabledButton.Size = New Size(116, 40)
		processingDisabledButton.TextAlign = ContentAlignment.MiddleLeft
		processingDisabledButton.Visible = True
		AddHandler processingDisabledButton.Click, AddressOf ProcessingDisabledButton_Click
		AddHandler processingDisabledButton.CheckedChanged, AddressOf ProcessingDisabledButton_CheckedChanged
		' Because the CheckedChanged handler is already attached, setting Checked to True raises
		' it, which repeats this text and color and calls UpdateProcessingStatus on the form
		' assigned in Process; False is the default and raises nothing.
		If LoyaltyClient.EnabledAndOnline Then
			processingDisabledButton.Text = "Disable lorlaVel"
			processingDisabledButton.ForeColor = Color.Black
			processingDisabledButton.Checked = False
		Else
			processingDisabledButton.Text = "Enable lorlaVel"
			processingDisabledButton.ForeColor = Color.AntiqueWhite
			processingDisabledButton.Checked = True
		End If
		frm.AddMenuItem(processingDisabledButton)
	End Sub

	Private Sub ConfigureSqlButton_Click(sender As Object, e As EventArgs)
		' Without privilege 9 the cashier only gets a warning and no configuration form is opened.
		If Not Session.Cashier.HasPrivilege(9) Then
			Dim msg As String = "RMS Manager rights are required to enable configure SQL."
			RMSHelpers.DisplayMessageBox(ShortConnectorTitle, msg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		' The dialog result is ignored; Using disposes the form once it closes.
		Using frm As Form = New SqlConfiguration()
			RMSHelpers.DisplayDialog(frm)
		End Using
	End Sub

	Private Sub AddConfigureSqlButton(frm As CustomerDetails)
		Dim configureSqlButton As ToolStripButton = New ToolStripButton()
		configureSqlButton.Alignment = ToolStripItemAlignment.Right
		configureSqlButton.AutoSize = False
		configureSqlButton.BackColor = Color.Transparent
		configureSqlButton.ForeColor = SystemColors.ControlText
		configureSqlButton.ImageAlign = ContentAlignment.MiddleLeft
		configureSqlButton.ImageTransparentColor = Color.Magenta
		configureSqlButton.Margin = New Padding(0)
		configureSqlButton.Name = "configureSqlButton"
		configureSqlButton.Padding = New Padding(8, 4, 1, 4)
		configureSqlButton.Size = New Size(116, 40)
		configureSqlButton.TextAlign = ContentAlignment.MiddleLeft
		configureSqlButton.Text = "Configure Database"
		configureSqlButton.ForeColor = Color.Black
		configureSqlButton.Visible = True
		AddHandler configureSqlButton.Click, AddressOf ConfigureSqlButton_Click
		frm.AddMenuItem(configureSqlButton)
	End Sub

	Private Async Sub ProcessingDisabledButton_Click(sender As Object, e As EventArgs)
		Await DisableButtonProcessingAsync()
	End Sub

	Private Async Function DisableButtonProcessingAsync() As Task
		' The warning text depends on which way the toggle would go.
		If Not Session.Cashier.HasPrivilege(9) Then
			Dim msg As String
			If LoyaltyClient.EnabledAndOnline Then
				msg = "RMS Manager rights are required to disable lorlaVel loyalty processing."
			Else
				msg = "RMS Manager rights are required to enable lorlaVel loyalty processing."
			End If
			RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", msg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Function
		End If

		' For example, if the client is enabled but offline, it registers first; if it is still
		' offline nothing else changes, otherwise EnableProcessing is skipped because Enabled is
		' already true, and Checked ends False.
		If LoyaltyClient.EnabledAndOnline Then
			LoyaltyClient.DisableProcessing()
		Else
			If Not LoyaltyClient.Online Then
				Await LoyaltyClient.RegisterAsync(_customerDetailsForm)
			End If
			If Not LoyaltyClient.Online Then Exit Function

			If Not LoyaltyClient.Enabled Then
				LoyaltyClient.EnableProcessing()
			End If
		End If
		' CheckedChanged fires only if this differs from the current value, so a failed or refused
		' toggle leaves the label untouched.
		processingDisabledButton.Checked = Not LoyaltyClient.EnabledAndOnline
	End Function


	Private Async Sub ProcessingDisabledButton_CheckedChanged(sender As Object, e As EventArgs)
		If processingDisabledButton.Checked Then
			processingDisabledButton.Text = "Enable lorlaVel"
			processingDisabledButton.ForeColor = Color.AntiqueWhite
		Else
			processingDisabledButton.Text = "Disable lorlaVel"
			processingDisabledButton.ForeColor = Color.Black
		End If
		_customerDetailsForm.UpdateProcessingStatus()
	End Sub

	Private Async Sub ConfigurationChanged(sender As Object, e As ConfigurationChangedEventArgs)
		' Settings are reloaded and the client re-registers under the native parent window rather
		' than the dialog.
		LoyaltyClient.UpdateSettings(ConnectorSettings.Current)
		Await LoyaltyClient.RegisterAsync(RMSHelpers.GetNativeRMSParentWindow())
		If _customerDetailsForm IsNot Nothing Then
			_customerDetailsForm.UpdateProcessingStatus()
		End If
	End Sub

End Class
