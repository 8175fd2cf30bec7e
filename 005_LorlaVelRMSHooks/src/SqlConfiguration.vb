Imports LorlaVel.VSFramework.Base.Data

''' <summary>
''' Database settings dialog. It shows the settings of the current data connection; OK saves the
''' four values, Cancel leaves them as they were.
''' </summary>
Public Class SqlConfiguration

    Private Sub SqlConfiguration_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim settings = DataConnector.Current.DataAccessFactory.CurrentSettings
        txtServer.Text = settings.Server
        txtDatabase.Text = settings.Database
        txtUserName.Text = settings.UserName
        txtPassword.Text = settings.ReadablePassword
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim settings = DataConnector.Current.DataAccessFactory.CurrentSettings
        settings.Server = txtServer.Text
        settings.Database = txtDatabase.Text
        settings.UserName = txtUserName.Text
        settings.ReadablePassword = txtPassword.Text
        settings.Save()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
