''' <summary>
''' Collects an age verification for one customer. On load it shows the customer's name and address,
''' birth date and verifier, and fills the method list with a placeholder plus six methods. The
''' accept button stays disabled until verification is allowed, a usable birth date exists, and a
''' real method is chosen. The button is re-evaluated on every selection change. The compliance
''' button edits the order's compliance level in a child dialog and ends this dialog with Retry, so
''' the caller must set CurrentCustomer and CurrentOrder before showing it.
''' </summary>
Public Class AgeVerification
    Private _currentCustomer As VSFramework.OrderProcessing.Customer
    Private _verifiedBy As String
    Private _verificationMethod As VSFramework.OrderProcessing.Customer.AgeVerificationMethod
    Private _currentOrder As VSFramework.OrderProcessing.Order
    Private _complianceSecurityLevel As Integer
    ''' <summary>
    ''' Defaults to allowing verification. It is read only in SetButtonStates, so a change made
    ''' after loading takes effect on the next selection change.
    ''' </summary>
    Private _allowVerification As Boolean = True
    Public WriteOnly Property AllowVerification() As Boolean
        Set(ByVal thisSetting As Boolean)
            _allowVerification = thisSetting
        End Set
    End Property
    Public Property CurrentCustomer() As VSFramework.OrderProcessing.Customer
        Get
            Return _currentCustomer
        End Get
        Set(ByVal value As VSFramework.OrderProcessing.Customer)
            _currentCustomer = value
        End Set
    End Property


    Public Property VerifiedBy() As String
        Get
            Return _verifiedBy
        End Get
        Set(ByVal value As String)
            _verifiedBy = value
        End Set
    End Property

    Public Property ComplianceSecurityLevel() As Integer
        Get
            Return _complianceSecurityLevel
        End Get
        Set(ByVal value As Integer)
            _complianceSecurityLevel = value
        End Set
    End Property

    Public ReadOnly Property VerificationMethod() As VSFramework.OrderProcessing.Customer.AgeVerificationMethod
        Get
            ' The selected item is always a VerificationMethodContainer added at load. While the
            ' placeholder is selected, this returns None.
            Dim vmc = CType(Me.cbVerification.SelectedItem, VerificationMethodContainer)
            Return vmc.Method
        End Get
    End Property
    Public Property CurrentOrder() As VSFramework.OrderProcessing.Order
        Get
            Return _currentOrder
        End Get
        Set(ByVal value As VSFramework.OrderProcessing.Order)
            _currentOrder = value
        End Set
    End Property

    Private Sub AgeVerification_Load(ByVal sender As Object, _
        ByVal e As EventArgs) Handles MyBase.Load

        ' _currentCustomer is used without a null check here and in SetButtonStates, so it must be
        ' assigned before the form loads.
        Me.txtCurrentAddress.Text = BuildCustomerAddress(Me._currentCustomer)

        ' The same present-and-after-cutoff test gates btnAccept, so a missing or placeholder
        ' birth date is neither displayed nor accepted.
        If Me._currentCustomer.BirthDate.HasValue AndAlso _
            Me._currentCustomer.BirthDate > #1/1/1900# Then
            Me.txtBirthDate.Text = Me._currentCustomer.BirthDate.Value.ToString("d")
        End If

        Me.txtVerifiedBy.Text = Me._verifiedBy

        With Me.cbVerification
            .SuspendLayout()
            .DisplayMember = "Label"
            .ValueMember = "Method"
            ' Clearing first keeps the list at exactly seven entries if the form is loaded again.
            .Items.Clear()
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.None, _
                                                        "Select Verification Method..."))
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.Employee, _
                                                        "Employee"))
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.EstablishedCustomer, _
                                                        "Established Member"))
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.ExternallyVerified, _
                                                        "Externally Verified"))
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.InPerson, _
                                                        "In Person"))
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.VerificationOnFile, _
                                                        "Verification On File"))
            .Items.Add(New VerificationMethodContainer(VSFramework.OrderProcessing.Customer.AgeVerificationMethod.Other, _
                                                        "Other"))
            ' Index 0 is the None placeholder, so the user starts with no method chosen and Accept
            ' disabled.
            .SelectedIndex = 0
            .ResumeLayout()
        End With

        ' This is called explicitly because setting SelectedIndex to a value it already holds does
        ' not raise SelectedIndexChanged.
        Me.SetButtonStates()
    End Sub


    ''' <summary>
    ''' Builds up to four lines and skips empty parts: the name, Address1, Address2, and the
    ''' city/state/zip line. For example, FirstName "Ann", LastName "Lee", Address1 "1 Main St", no
    ''' city, State "XX", Zip "12345" gives "Ann Lee", "1 Main St", "XX  12345". There is no
    ''' trailing line break after the last line.
    ''' </summary>
    Private Function BuildCustomerAddress(ByVal currentCustomer As _
            VSFramework.OrderProcessing.Customer) As String

        Dim customerAddress As New Text.StringBuilder
        If Not String.IsNullOrEmpty(currentCustomer.FirstName) Then
            customerAddress.Append(currentCustomer.FirstName)
            ' The separating space is added only when both names exist, so a single name carries
            ' no stray space.
            If Not String.IsNullOrEmpty(currentCustomer.LastName) Then
                customerAddress.Append(" ")
            End If
        End If
        If Not String.IsNullOrEmpty(currentCustomer.LastName) Then
            customerAddress.Append(currentCustomer.LastName)
        End If
        If customerAddress.Length > 0 Then
            customerAddress.AppendLine()
        End If

        If Not String.IsNullOrEmpty(currentCustomer.Address1) Then
            customerAddress.AppendLine(currentCustomer.Address1)
        End If

        If Not String.IsNullOrEmpty(currentCustomer.Address2) Then
            customerAddress.AppendLine(currentCustomer.Address2)
        End If

        ' A comma precedes the state only after a city. Two spaces precede the zip only when
        ' something comes before it on that line.
        If Not String.IsNullOrEmpty(currentCustomer.City) Then
            customerAddress.Append(currentCustomer.City)
            If Not String.IsNullOrEmpty(currentCustomer.State) Then
                customerAddress.Append(", ")
                customerAddress.Append(currentCustomer.State)
            End If
            If Not String.IsNullOrEmpty(currentCustomer.ZipCode) Then
                customerAddress.Append("  ")
                customerAddress.Append(currentCustomer.ZipCode)
            End If
        Else
            If Not String.IsNullOrEmpty(currentCustomer.State) Then
                customerAddress.Append(currentCustomer.State)
                If Not String.IsNullOrEmpty(currentCustomer.ZipCode) Then
                    customerAddress.Append("  ")
                    customerAddress.Append(currentCustomer.ZipCode)
                End If
            Else
                If Not String.IsNullOrEmpty(currentCustomer.ZipCode) Then
                    customerAddress.Append(currentCustomer.ZipCode)
                End If
            End If
        End If

        Return customerAddress.ToString
    End Function

    Private Sub cbVerification_SelectedIndexChanged(sender As Object, e As EventArgs) _
            Handles cbVerification.SelectedIndexChanged

        SetButtonStates()
    End Sub

    Private Sub SetButtonStates()
        ' All four conditions must hold. The cast assumes an item is selected, which the load step
        ' guarantees through index 0.
        Me.btnAccept.Enabled = _allowVerification AndAlso
            _currentCustomer.BirthDate.HasValue AndAlso
            _currentCustomer.BirthDate > #1/1/1900# AndAlso
            CType(Me.cbVerification.SelectedItem, VerificationMethodContainer).Method <> VSFramework.OrderProcessing.Customer.AgeVerificationMethod.None

    End Sub

    Private Sub btnComplianceLevel_Click(sender As Object, e As EventArgs) _
            Handles btnComplianceLevel.Click

        ' The child dialog starts from the order's current level and this form's security level.
        ' Only OK writes the level back to the order.
        Using compliance As New Controls.ComplianceSettings()
            compliance.Level = Me._currentOrder.ComplianceLevel
            compliance.SecurityLevel = ComplianceSecurityLevel
            If compliance.ShowDialog(Me) = DialogResult.OK Then
                Me._currentOrder.ComplianceLevel = compliance.Level
                ' Setting DialogResult on a modal form closes it, and Retry tells the caller the
                ' compliance level changed.
                Me.DialogResult = Windows.Forms.DialogResult.Retry
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Pairs an enum value with display text for the combo box. The strings "Label" and "Method"
    ''' set as DisplayMember and ValueMember must match these property names.
    ''' </summary>
    Public Class VerificationMethodContainer
        Private _method As VSFramework.OrderProcessing.Customer.AgeVerificationMethod
        Private _label As String

        Public Sub New(ByVal method As VSFramework.OrderProcessing.Customer.AgeVerificationMethod, _
                        ByVal label As String)
            Me._method = method
            Me._label = label
        End Sub

        Public ReadOnly Property Method() As VSFramework.OrderProcessing.Customer.AgeVerificationMethod
            Get
                Return _method
            End Get
        End Property

        Public ReadOnly Property Label() As String
            Get
                Return _label
            End Get
        End Property
    End Class
End Class
