' A settings form for a point-of-sale store application reads a flag set of installed hooks from
' the machine registry when it loads and ticks the matching checkboxes. On OK, it rebuilds the
' store's POS buttons from those checkboxes and installs or removes the core hooks. It then writes
' the new flag set back to the same registry value and saves the gift-card setting. The
' InstalledHooks field carries the loaded flags to the OK handler, so Load must run before OK is
' useful.
Imports lorlaVel.RMSComHooks
Imports LorlaVel.VSFramework.Entities
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection

Public Class RMSConfig

    Private Const directorURL As String = "https://director.example"
    ''' <summary>
    ''' Registry key under the local machine where the store application reads its POS display
    ''' settings, including the status page path written by InstallPOSStatusWindow.
    ''' </summary>
    Private Const RmsAppUserHive As String = "SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display"
    Private Const RegKeyTransactionWebStatusFilename As String = "TransactionWebStatusFilename"
    ''' <summary>
    ''' Settings key whose Hooks value holds the hook flags as an Integer; Load reads it and OK
    ''' overwrites it.
    ''' </summary>
    Private Const RegKeySettings As String = "Software\BeldaVex\RMSEnhancementPack"
    Private Const RegValueHooks As String = "Hooks"

    ''' <summary>
    ''' Set during Load, either from the registry or from a default set, and read by the OK handler
    ''' to keep the GiftCards flag, which no checkbox controls.
    ''' </summary>
    Dim InstalledHooks As HookList

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim myHooks As HookList = HookList.None

        Dim btnLocation As String
        Dim ButtonBuilder As ButtonConfiguration
        Dim HC As HookAdmin

        If ChkClearHooks.Checked Then
            ' This asks again even though the checkbox handler already confirmed, so a No here
            ' leaves the registry and buttons untouched.
            If MessageBox.Show("You have chosen to remove all installed RMS Hooks." & vbCr & "This may cause software from other manufacturers to stop working." & vbCr & "Are you sure you wish to do this?", "Confirm Installation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                Return
            End If
        End If
        '------------------------ Files  ------------------------------
        If chkCustomWindow.Checked Then InstallPOSStatusWindow()

        '------------------------ RMS Hooks ---------------------------
        ButtonBuilder = New ButtonConfiguration
        ' Buttons are cleared before any are added, so the buttons present afterwards match only
        ' the boxes ticked now.
        If ChkClearHooks.Checked Then
            'remove all buttons from RMS
            ButtonBuilder.RemoveAllButtons()
        Else
            'Remove all evtr hooks
            ButtonBuilder.RemoveGARLAVEXButtons()
        End If

        'Add Core Lorlavel Hooks
        HC = New HookAdmin(Nothing)
        If cbLorlaVelHooks.Checked Then
            HC.SetCoreHooks()
        Else
            HC.RemoveCoreHooks()
        End If

        'Add data hooks
        Dim appFolder As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

        ' Each ticked box ORs its flag into myHooks and adds a button whose image comes from the
        ' Images folder beside the running assembly; unticked boxes add nothing, since their
        ' buttons were already removed above.
        If cbDirector.Checked Then
            myHooks = myHooks Or HookList.Director

            btnLocation = Path.Combine(appFolder, "Images\lorlavel-director.gif")
            ' The Director button uses the directorURL constant as its target, while the other
            ' buttons name a hook class by its full type name.
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.ExcludesTransaction, "lorlaVel Director", directorURL, btnLocation)
        End If

        If cbCustomerView.Checked Then
            myHooks = myHooks Or HookList.CustomerView

            btnLocation = Path.Combine(appFolder, "Images\view-customer.gif")
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.RunsFunction, "Customer View", "LorlaVel.RMSComHooks.CustomerDetailsHook", btnLocation)
        End If

        If cbDiscounts.Checked Then
            myHooks = myHooks Or HookList.Discounting

            btnLocation = Path.Combine(appFolder, "Images\preview-discount.gif")
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.RunsFunction, "Calculate Discounts", "LorlaVel.RMSComHooks.CalculateDiscountsHook", btnLocation)
        End If

        If cbShipping.Checked Then
            myHooks = myHooks Or HookList.Shipping

            btnLocation = Path.Combine(appFolder, "Images\ship-order.gif")
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.RunsFunction, "Shipping", "LorlaVel.RMSComHooks.ShippingHook", btnLocation)
        End If

        If cbEmailRegistration.Checked Then
            myHooks = myHooks Or HookList.EmailRegistration

            btnLocation = Path.Combine(appFolder, "Images\email-registration.gif")
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.RunsFunction, "Email Registration", "LorlaVel.RMSComHooks.QuickSignupHook", btnLocation)
        End If

        If cbEmailRegistration.Checked Then
            myHooks = myHooks Or HookList.EmailRegistration

            btnLocation = Path.Combine(appFolder, "Images\email-registration.gif")
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.RunsFunction, "Email Registration", "LorlaVel.RMSComHooks.QuickEditHook", btnLocation)
        End If

        If cbLoyaltyTender.Checked Then
            myHooks = myHooks Or HookList.LoyaltyTender

            btnLocation = Path.Combine(appFolder, "Images\loyalty-tender.gif")
            ButtonBuilder.AddButton(Global.LorlaVel.VSFramework.Entities.ButtonType.RunsFunction, "Loyalty Tender", "LorlaVel.RMSComHooks.LoyaltyTenderHook", btnLocation)
        End If

        ' No checkbox sets GiftCards, so it is carried over from the flags read when the form loaded.
        myHooks = myHooks Or (InstalledHooks And HookList.GiftCards)

        ' CreateSubKey opens the key for writing and creates it if missing; the flags are stored
        ' as an Integer, which Load converts back to HookList.
        Using settingsKey = Registry.LocalMachine.CreateSubKey(RegKeySettings)
            settingsKey.SetValue(RegValueHooks, CType(myHooks, Integer))
        End Using

        ' This reads the GiftCards bit from the loaded flags, which is the same bit carried into
        ' myHooks above.
        HookUserSettings.Current.EnableGiftCardSupport = (InstalledHooks And HookList.GiftCards) = HookList.GiftCards
        HookUserSettings.Current.Save()

        ' Setting DialogResult before closing lets a caller that used ShowDialog see OK.
        DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the path to status.htm is written to the display key; the file itself is neither copied
    ''' nor checked for existence.
    ''' </summary>
    Private Sub InstallPOSStatusWindow()
        Dim appFolder As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
        Dim htmlFilename = Path.Combine(appFolder, "Images\status.htm")

        ' update the HTML file for the main RMS information screen
        Using displayKey = Registry.LocalMachine.CreateSubKey(RmsAppUserHive)
            displayKey.SetValue(RegKeyTransactionWebStatusFilename, htmlFilename)
        End Using
    End Sub

    Private Sub RMSConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Set up Form values
        Try
            ' Read as Object so a missing value comes back as Nothing and the defaults below
            ' apply.
            Dim myHooks As Object
            Using key = Registry.LocalMachine.CreateSubKey(RegKeySettings)
                myHooks = key.GetValue(RegValueHooks)
            End Using

            ' These are the defaults when no Hooks value has been stored yet; LoyaltyTender and
            ' EmailRegistration are not among them, so those boxes start unticked on a first run.
            InstalledHooks = HookList.Director Or HookList.Discounting Or HookList.CustomerView Or HookList.GiftCards Or HookList.Shipping
            If myHooks IsNot Nothing Then InstalledHooks = CType(myHooks, HookList)

            ' Boxes are only ever set to True here, so any box whose flag is absent keeps the
            ' state it already had on the form.
            If (InstalledHooks And HookList.Director) = HookList.Director Then cbDirector.Checked = True
            If (InstalledHooks And HookList.CustomerView) = HookList.CustomerView Then cbCustomerView.Checked = True
            If (InstalledHooks And HookList.Discounting) = HookList.Discounting Then cbDiscounts.Checked = True
            If (InstalledHooks And HookList.Shipping) = HookList.Shipping Then cbShipping.Checked = True
            If (InstalledHooks And HookList.LoyaltyTender) = HookList.LoyaltyTender Then cbLoyaltyTender.Checked = True
            If (InstalledHooks And HookList.EmailRegistration) = HookList.EmailRegistration Then cbEmailRegistration.Checked = True
        Catch
            'don't want to stop the form from opening, but OK must not save settings that were never read
            btnOK.Enabled = False
        End Try
    End Sub


    Private Sub ChkClearHooks_CheckedChanged(sender As Object, e As EventArgs) Handles ChkClearHooks.CheckedChanged
        If ChkClearHooks.Checked Then
            ' Button2 makes No the default answer; if the user declines, unticking the box raises
            ' this event again, but the Checked test then skips the prompt.
            If MessageBox.Show("This will remove all RMS Hooks, including hooks for add-ins from other vendors.  Add-ins may not function correctly when hooks are removed." & Environment.NewLine & Environment.NewLine & "Are you sure you want to remove all RMS Hooks?",
                               "lorlaVel POS Connector for RMS", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                ChkClearHooks.Checked = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' The dialog is filled with the current gift-card settings, and they are written back and
    ''' saved only when it returns OK; Finally disposes of the dialog even if showing it throws.
    ''' </summary>
    Private Sub btnAdvanced_Click(sender As Object, e As EventArgs)
        Dim ConfigForm As AdvancedRMSConfig = Nothing
        Try
            ConfigForm = New AdvancedRMSConfig
            ConfigForm.EnableMultipleGiftCards = HookUserSettings.Current.EnableMultipleGiftCards
            ConfigForm.EnableManagerUI = HookUserSettings.Current.EnableGiftCardUI
            If ConfigForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                HookUserSettings.Current.EnableMultipleGiftCards = ConfigForm.EnableMultipleGiftCards
                HookUserSettings.Current.EnableGiftCardUI = ConfigForm.EnableManagerUI
                HookUserSettings.Current.Save()
            End If
        Finally
            If ConfigForm IsNot Nothing Then
                ConfigForm.Dispose()
            End If
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub chkCustomWindow_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomWindow.CheckedChanged

    End Sub
End Class
