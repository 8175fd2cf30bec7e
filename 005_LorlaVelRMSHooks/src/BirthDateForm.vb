' Dialog that collects a birth date. OK accepts only non-empty text that DateTime.TryParse can
' read, leaving the parsed value in BirthDate for the caller.
Imports System.Windows.Forms

Public Class BirthDateForm
    Public BirthDate As DateTime
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        If txtBirthDate.Text.Length = 0 Then
            MsgBox("A birth date is required to continue.")
            ' Setting DialogResult to None keeps the dialog open so the entry can be corrected.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If
        If Not DateTime.TryParse(txtBirthDate.Text, BirthDate) Then
            MsgBox("Please enter a valid birth date to continue")
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
