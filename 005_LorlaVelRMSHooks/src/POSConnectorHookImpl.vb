' Shows the customer view form with two extra toolbar buttons, one opening the SQL configuration
' form and one switching loyalty processing on or off. Process wires the form's events, adds the
' buttons, applies the saved offline state, shows the form and disposes it afterward. The toggle
' click and the configuration-changed handler both save
' RMSConnectorSettings.Current.DisableProcessing, restyle the toggle button and push the offline
' state to the open form. Both handlers rely on the _customerViewForm and btnOffLine fields that
' Process and AddOffLineButton set up.
Imports lorlaVel.Rms.Implementation
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.POSConnector.RMS.Dialogs

Public Class POSConnectorHookImpl
    Inherits BaseHookImpl
    ''' <summary>
    ''' Kept as a field so the click and configuration handlers can restyle the same button that
    ''' AddOffLineButton created.
    ''' </summary>
    Dim btnOffLine As ToolStripButton
    ''' <summary>
    ''' Holds the form only while Process runs; the Finally block disposes it and resets it to
    ''' Nothing, which ConfigurationChanged checks before its final update.
    ''' </summary>
    Dim _customerViewForm As CustomerView = Nothing

    Public Sub New(ByVal session As Object)
        MyBase.New(HookRoot.LoyaltyClient, session)
    End Sub

    Public Function Process() As Boolean

        Try
            _customerViewForm = New CustomerView(LoyaltyClient)
            ' Customer selection on the form is routed to BeforeCustomerChanged and
            ' CustomerChanged before the form is shown.
            AddHandler _customerViewForm.BeforeSelectCustomer, AddressOf BeforeCustomerChanged
            AddHandler _customerViewForm.CustomerChanged, AddressOf CustomerChanged
            _customerViewForm.AccountNumber = Session.Transaction.Customer.AccountNumber
            _customerViewForm.CashierName = Session.Cashier.Name
            _customerViewForm.CashierCode = Session.Cashier.Number

            AddHandler _customerViewForm.ConfigurationChanged, AddressOf ConfigurationChanged

            ' The SQL button is added before the offline button, so it reaches the form's menu
            ' first.
            AddConfigureSqlButton(_customerViewForm)
            AddOffLineButton(_customerViewForm)

            ' A saved disabled state puts the form offline before it is shown, matching the
            ' checked state that AddOffLineButton gave the toggle button.
            If RMSConnectorSettings.Current.DisableProcessing Then
                _customerViewForm.SetOffLine(True)
            End If
            RMSHelpers.DisplayDialog(_customerViewForm)
        Finally
            ' This runs even when setup or the dialog throws, so the form is disposed either way;
            ' an exception still propagates, and SetFocusToRMS is then skipped.
            If _customerViewForm IsNot Nothing Then

                _customerViewForm.Dispose()
                _customerViewForm = Nothing
            End If
        End Try

        RMSHelpers.SetFocusToRMS()
        Return True
    End Function

    ''' <summary>
    ''' Uses the same layout as the SQL button and labels the button for the action a click would
    ''' take, so when processing is disabled it reads Enable and starts checked.
    ''' </summary>
    Private Sub AddOffLineButton(ByVal frm As CustomerView)
        btnOffLine = New ToolStripButton
        btnOffLine.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        btnOffLine.AutoSize = False
        btnOffLine.BackColor = System.Drawing.Color.Transparent
        btnOffLine.ForeColor = System.Drawing.SystemColors.ControlText
        btnOffLine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        btnOffLine.ImageTransparentColor = System.Drawing.Color.Magenta
        btnOffLine.Margin = New System.Windows.Forms.Padding(0)
        btnOffLine.Name = "btnOffLine"
        btnOffLine.Padding = New System.Windows.Forms.Padding(8, 4, 1, 4)
        btnOffLine.Size = New System.Drawing.Size(116, 40)
        btnOffLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        btnOffLine.Visible = True

        AddHandler btnOffLine.Click, AddressOf btnOffLine_Click

        If RMSConnectorSettings.Current.DisableProcessing Then
            btnOffLine.Text = "Enable lorlaVel"
            btnOffLine.ForeColor = Color.AntiqueWhite
            btnOffLine.Checked = True
        Else
            btnOffLine.Text = "Disable lorlaVel"
            btnOffLine.ForeColor = Color.Black
        End If

        frm.AddMenuItem(btnOffLine)
    End Sub

    Private Sub ConfigureSqlButton_Click(sender As Object, e As EventArgs)
        ' A cashier without privilege 9 only gets a warning, and the configuration form is not
        ' opened.
        If Not Session.Cashier.HasPrivilege(9) Then
            Dim msg As String = "RMS Manager rights are required to enable configure SQL."
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, msg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        Using frm As Form = New SqlConfiguration
            RMSHelpers.DisplayDialog(frm)
        End Using
    End Sub

    Private Sub AddConfigureSqlButton(ByVal frm As CustomerView)
        Dim configureSqlButton = New ToolStripButton
        configureSqlButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        configureSqlButton.AutoSize = False
        configureSqlButton.BackColor = System.Drawing.Color.Transparent
        configureSqlButton.ForeColor = System.Drawing.SystemColors.ControlText
        configureSqlButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        configureSqlButton.ImageTransparentColor = System.Drawing.Color.Magenta
        configureSqlButton.Margin = New System.Windows.Forms.Padding(0)
        configureSqlButton.Name = "configureSqlButton"
        configureSqlButton.Padding = New System.Windows.Forms.Padding(8, 4, 1, 4)
        configureSqlButton.Size = New System.Drawing.Size(116, 40)
        configureSqlButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        configureSqlButton.Text = "Configure Database"
        configureSqlButton.ForeColor = Color.Black
        configureSqlButton.Visible = True

        AddHandler configureSqlButton.Click, AddressOf ConfigureSqlButton_Click

        frm.AddMenuItem(configureSqlButton)
    End Sub

    ''' <summary>
    ''' For a cashier with privilege 9, switches DisableProcessing. Enabling first registers the
    ''' connector if it is not registered; disabling unregisters it first. Only then is the setting
    ''' flipped, saved, and shown on the button and the form.
    ''' </summary>
    Private Async Sub btnOffLine_Click(sender As Object, e As EventArgs)
        If Not Session.Cashier.HasPrivilege(9) Then
            Dim msg As String
            If RMSConnectorSettings.Current.DisableProcessing Then
                msg = "RMS Manager rights are required to enable lorlaVel loyalty processing."
            Else
                msg = "RMS Manager rights are required to disable lorlaVel loyalty processing."
            End If
            RMSHelpers.DisplayMessageBox("lorlaVel POS Connector", msg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        If RMSConnectorSettings.Current.DisableProcessing Then
            ' AndAlso short-circuits, so an already registered client skips the dialog, and only a
            ' non-OK result from RegisterConnector stops the switch before the setting changes.
            If LoyaltyClient.IsRegistered = False AndAlso (Await CustomerView.RegisterConnector(LoyaltyClient)) <> DialogResult.OK Then
                Return
            End If
        Else
            LoyaltyClient.Unregister()
        End If

        RMSConnectorSettings.Current.DisableProcessing = Not RMSConnectorSettings.Current.DisableProcessing
        RMSConnectorSettings.Current.Save()

        btnOffLine.Checked = RMSConnectorSettings.Current.DisableProcessing
        ' The button also reads Enable when the client is not registered, even if processing has
        ' just been switched on.
        If RMSConnectorSettings.Current.DisableProcessing OrElse LoyaltyClient.IsRegistered = False Then
            btnOffLine.Text = "Enable lorlaVel"
            btnOffLine.ForeColor = Color.AntiqueWhite
        Else
            btnOffLine.Text = "Disable lorlaVel"
            btnOffLine.ForeColor = Color.Black
        End If
        _customerViewForm.SetOffLine(RMSConnectorSettings.Current.DisableProcessing)
    End Sub

    ''' <summary>
    ''' Any configuration change unregisters the connector and registers it again. An OK result
    ''' brings the connector online and any other result takes it offline; that outcome sets the
    ''' saved DisableProcessing value, the toggle button's state and e.ConnectorOnline.
    ''' </summary>
    Private Async Sub ConfigurationChanged(ByVal sender As Object, ByVal e As ConfigurationChangedEventArgs)
        LoyaltyClient.Unregister()

        Dim result = Await CustomerView.RegisterConnector(LoyaltyClient)
        If result = DialogResult.OK Then
            RMSConnectorSettings.Current.DisableProcessing = False
            RMSConnectorSettings.Current.Save()
            btnOffLine.Text = "Disable lorlaVel"
            btnOffLine.ForeColor = Color.Black
            btnOffLine.Checked = False
            e.ConnectorOnline = True
        Else
            RMSConnectorSettings.Current.DisableProcessing = True
            RMSConnectorSettings.Current.Save()
            btnOffLine.Text = "Enable lorlaVel"
            btnOffLine.ForeColor = Color.AntiqueWhite
            btnOffLine.Checked = True
            e.ConnectorOnline = False
        End If
        ' The form read e.ConnectorOnline when this handler first awaited, so it is told again here.
        If _customerViewForm IsNot Nothing Then _customerViewForm.SetOffLine(Not e.ConnectorOnline)
    End Sub
End Class
