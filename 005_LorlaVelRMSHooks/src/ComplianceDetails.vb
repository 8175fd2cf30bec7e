''' <summary>
''' Lists the issues given through Issues and shows the description of whichever one is selected.
''' Issues must be set before the form loads.
''' </summary>
Public Class ComplianceDetails
    Private _issues As List(Of VSFramework.OrderProcessing.ComplianceIssue)

    Property Issues() As List(Of VSFramework.OrderProcessing.ComplianceIssue)
        Get
            Return _issues
        End Get
        Set(ByVal value As List(Of VSFramework.OrderProcessing.ComplianceIssue))
            _issues = value
        End Set
    End Property

    Private Sub ComplianceDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each issue As VSFramework.OrderProcessing.ComplianceIssue In _issues
            lbIssues.Items.Add(issue)
        Next
        ' Issues are listed by ComplianceDescription. The text box shows the separate Description
        ' property.
        lbIssues.DisplayMember = "ComplianceDescription"
        If lbIssues.Items.Count > 0 Then
            ' Selecting the first issue fires SelectedIndexChanged, which fills txtRule
            ' immediately.
            lbIssues.SelectedIndex = 0
        End If
    End Sub

    Private Sub lbIssues_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbIssues.SelectedIndexChanged
        Dim ci As VSFramework.OrderProcessing.ComplianceIssue = CType(lbIssues.SelectedItem, VSFramework.OrderProcessing.ComplianceIssue)
        txtRule.Text = ci.Description
    End Sub

End Class
