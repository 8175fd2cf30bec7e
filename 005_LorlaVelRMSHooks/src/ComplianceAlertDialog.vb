' Lists the compliance problem reports for an order, fills the read-only fields for the selected
' report, and can open a details window or a compliance-level editor. ComplianceProblems and
' IsManager must be set before the form loads, and CurrentOrder before the level button is used.
' Accepting a new level writes it onto the order and closes this dialog with Retry.
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.Controls
Imports LorlaVel.POSConnector.RMS.Configuration

Public Class ComplianceAlertDialog
    Private _complianceProblems As List(Of ComplianceProblemReport)
    Private _isManager As Boolean = False
    Private _currentOrder As Order


    Property ComplianceProblems() As List(Of ComplianceProblemReport)
        Get
            Return _complianceProblems
        End Get
        Set(ByVal value As List(Of ComplianceProblemReport))
            _complianceProblems = value
        End Set
    End Property

    Property IsManager() As Boolean
        Get
            Return _isManager
        End Get
        Set(ByVal value As Boolean)
            _isManager = value
        End Set
    End Property

    Property CurrentOrder() As Order
        Get
            Return _currentOrder
        End Get
        Set(ByVal value As Order)
            _currentOrder = value
        End Set
    End Property

    Private Sub ComplianceErrorDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The level button appears if cashiers may override, or if managers may override and the
        ' user is a manager.
        If RMSConnectorSettings.Current.CashierOverrideCompliance OrElse (RMSConnectorSettings.Current.ManagerOverrideCompliance AndAlso IsManager) Then
            btnLevel.Visible = True
        End If

        ttComplianceError.SetToolTip(btnCancel, "Cancel the submission and return to the RMS transaction screen.")
        ttComplianceError.SetToolTip(btnLevel, "Change the compliance check to allow the order to be submitted.")

        ' Selecting index 0 below raises SelectedIndexChanged, which fills the text fields for the
        ' first report. Nothing is selected when the list is empty.
        lbFailures.Items.AddRange(_complianceProblems.ToArray())
        lbFailures.DisplayMember = "Message"
        If lbFailures.Items.Count > 0 Then
            lbFailures.SelectedIndex = 0
        End If

        If IsManager Then
            ' The button can be visible but disabled: a configured level of 1 or lower disables it
            ' for that role.
            btnLevel.Enabled = RMSConnectorSettings.Current.ManagerComplianceOverrideLevel > 1
        Else
            btnLevel.Enabled = RMSConnectorSettings.Current.CashierComplianceOverrideLevel > 1
        End If
    End Sub

    Private Sub lbFailures_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFailures.SelectedIndexChanged
        Dim cpr As ComplianceProblemReport = CType(lbFailures.SelectedItem, ComplianceProblemReport)
        ' Reports that carry an Issues collection show placeholder text and defer to the details
        ' window. Other reports show their own target, key and error code.
        If Not (cpr.Issues Is Nothing) Then
            txtComplianceArea.Text = "Compliance Issue"
            txtKeyField.Text = "See details..."
            txtErrorCode.Text = "See details..."
        Else
            txtComplianceArea.Text = cpr.Target
            txtKeyField.Text = cpr.Key
            txtErrorCode.Text = cpr.ErrorCode
        End If
        ' Details opens only when there is at least one issue. A null or empty Issues collection
        ' leaves the button disabled.
        btnDetails.Enabled = Not (cpr.Issues Is Nothing) AndAlso cpr.Issues.Count > 0
    End Sub

    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        Dim cpr As ComplianceProblemReport = CType(lbFailures.SelectedItem, ComplianceProblemReport)
        Using detailsForm As New ComplianceDetails()
            ' The details form gets a new list copied from the report's issues, not the report's
            ' own collection.
            detailsForm.Issues = New List(Of LorlaVel.VSFramework.OrderProcessing.ComplianceIssue)(cpr.Issues)
            detailsForm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLevel.Click
        Using complianceForm As New ComplianceSettings()
            ' The editor starts at the order's current level and is limited by the override level
            ' for the user's role.
            complianceForm.Level = _currentOrder.ComplianceLevel
            If IsManager Then
                complianceForm.SecurityLevel = RMSConnectorSettings.Current.ManagerComplianceOverrideLevel
            Else
                complianceForm.SecurityLevel = RMSConnectorSettings.Current.CashierComplianceOverrideLevel
            End If
            If complianceForm.ShowDialog(Me) = DialogResult.OK Then
                ' Only OK changes the order. Setting DialogResult to Retry then closes this modal
                ' dialog.
                _currentOrder.ComplianceLevel = complianceForm.Level
                Me.DialogResult = Windows.Forms.DialogResult.Retry
            End If
        End Using
    End Sub


End Class
