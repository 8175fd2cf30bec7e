' Registers and unregisters point-of-sale COM hooks under the Store Operations Hooks key in
' LocalMachine. Each hook is a numbered subkey holding Caption, Description, HookType, ObjectName
' and Parameter, and the key's Count value tracks how many hooks are in use. SetHooks reuses a
' subkey whose ObjectName already matches, otherwise it creates one at the next number. ClearHooks
' drops entries with three ObjectName prefixes, shifts the rest down and blanks the slots above.
' Progress goes to an optional log delegate.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Public Class HookAdmin

    Public Delegate Sub LogMethodDelegate(ByVal output As String)

    Private ReadOnly Log As LogMethodDelegate

    Public Sub New(Optional logMethod As LogMethodDelegate = Nothing)
        If logMethod Is Nothing Then
            ' A no-op stands in when no delegate is given, so Log can be called without a null
            ' check.
            Log = AddressOf NullLog
        Else
            Log = logMethod
        End If
    End Sub

    Private Sub NullLog(ByVal output As String)
    End Sub

    Public Sub SetHooks()
        SetCoreHooks()
    End Sub

    Public Sub ClearHooks()
        RemoveCoreHooks()
    End Sub


    ' These are the basic lorlavel hooks required for most versions of RMS.  Others can be added as special cases.
    Public Sub SetCoreHooks()
        ' The key must already exist, and it is opened writable for SetValue and CreateSubKey.
        Dim regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Retail Management System\Store Operations\Hooks", True)
        Log("Opened " & regKey.Name)
        ' Count is stored as a string, so it is read with CInt and written with CStr. A missing
        ' value comes back as Nothing, which CInt turns into 0.
        Dim hookNum As Integer = CInt(regKey.GetValue("Count"))
        Log("Beginning with " & hookNum.ToString & " hooks.")
        ' hookNum advances only when AddHook creates a new subkey, so re-running leaves Count
        ' unchanged. For example, Count 3 with none present yields subkeys 003 to 007 and Count 8.
        If AddHook(regKey, hookNum, "Start POS Hook", "lorlaVel RMS Hooks", "7", "LorlaVel.RMSComHooks.StartPOSHook", "1") Then
            hookNum += 1
        End If
        If AddHook(regKey, hookNum, "InitializeTransaction Hook", "lorlaVel RMS Hooks", "6", "LorlaVel.RMSComHooks.InitializeTransactionHook", "1") Then
            hookNum += 1
        End If

        If AddHook(regKey, hookNum, "Tender Hook", "lorlaVel RMS Hooks", "2", "LorlaVel.RMSComHooks.TenderHook", "1") Then
            hookNum += 1
        End If
        If AddHook(regKey, hookNum, "PrintReceipt Hook", "lorlaVel RMS Hooks", "1", "LorlaVel.RMSComHooks.PrintReceiptHook", "1") Then
            hookNum += 1
        End If


        If AddHook(regKey, hookNum, "TenderEnd Hook", "lorlaVel RMS Hooks", "15", "LorlaVel.RMSComHooks.TenderEndHook", "1") Then
            hookNum += 1
        End If


        regKey.SetValue("Count", CStr(hookNum))
        Log("Complete: " & hookNum.ToString & " hooks.")
        regKey.Close()
    End Sub

    Public Sub RemoveCoreHooks()
        ' This is a system wide removal of our hook references.
        RemoveHooks()
    End Sub

    ''' <summary>
    ''' Searches the subkeys for a matching ObjectName and overwrites that entry in place. Otherwise
    ''' it creates a subkey named by hookNum padded to three digits, so 4 becomes 004. It returns
    ''' True only when the subkey is new.
    ''' </summary>
    Private Function AddHook(regKey As Microsoft.Win32.RegistryKey, ByVal hookNum As Integer, Name As String, Description As String, HookType As String, ObjectName As String, Parameter As String) As Boolean ' Return true if created, false if exists.

        Log("Adding hook " & Name & " as hook " & hookNum.ToString)
        Dim created As Boolean
        Dim thisRegKey As Microsoft.Win32.RegistryKey = Nothing
        ' Look for existing hook.
        For Each keyName In regKey.GetSubKeyNames
            Dim lookRegKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey(keyName, True)
            If CStr(lookRegKey.GetValue("ObjectName", "")) = ObjectName Then
                thisRegKey = lookRegKey
                created = False
                Log("Found existing hook " & ObjectName & " at " & thisRegKey.Name)
                Exit For
            End If
            lookRegKey.Close()
        Next
        If IsNothing(thisRegKey) Then
            ' CreateSubKey opens the subkey instead if one with this name already exists.
            thisRegKey = regKey.CreateSubKey(hookNum.ToString("000"))
            Log("Hook " & Name & " not found.  Created hook " & thisRegKey.Name)
            created = True
        End If
        Try
            thisRegKey.SetValue("Caption", Name)
            thisRegKey.SetValue("Description", Description)
            thisRegKey.SetValue("HookType", HookType)
            thisRegKey.SetValue("ObjectName", ObjectName)
            thisRegKey.SetValue("Parameter", Parameter)
            Log("Hook Created " & Name & " not found.  Created hook " & thisRegKey.Name)
        Catch ex As Exception
            Log("Hook creation failed for " & Name & ".")
        End Try
        thisRegKey.Close()
        Return created

    End Function
    ''' <summary>
    ''' Walks the subkeys in ordinal order, with j as the next slot to fill. Matching entries
    ''' decrement Count, and other entries are copied down into slot j. For example, if 000 matches
    ''' and 001 does not, 001's values move to 000 and j ends at 1.
    ''' </summary>
    Private Sub RemoveHooks()
        Dim regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Retail Management System\Store Operations\Hooks", True)

        Dim hookNum As Integer = CInt(regKey.GetValue("Count"))
        Dim j As Integer = 0
        For Each keyName In regKey.GetSubKeyNames.OrderBy(Function(n) n, StringComparer.Ordinal)
            Dim thisRegKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey(keyName)
            Dim objectName As String = CStr(thisRegKey.GetValue("ObjectName", ""))
            If objectName.StartsWith("EVTRMSHooks") Or objectName.StartsWith("LorlaVel.RMSHooks") Or objectName.StartsWith("LorlaVel.RMSComHooks") Then
                hookNum -= 1  ' Decrement the count.
            Else
                ' Subkey names are numeric and walked in ascending order; slot j was already
                ' visited, so it exists.
                If j <> CInt(keyName) Then ' We have a gap to close up
                    Dim renumRegKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey(j.ToString("000"), True)
                    renumRegKey.SetValue("Caption", thisRegKey.GetValue("Caption"))
                    renumRegKey.SetValue("Description", thisRegKey.GetValue("Description"))
                    renumRegKey.SetValue("HookType", thisRegKey.GetValue("HookType"))
                    renumRegKey.SetValue("ObjectName", thisRegKey.GetValue("ObjectName"))
                    renumRegKey.SetValue("Parameter", thisRegKey.GetValue("Parameter"))
                    renumRegKey.Close()
                End If
                j += 1
            End If
            thisRegKey.Close()
        Next
        ' Clamped at zero because Count drops once per matching subkey, whatever its starting
        ' value.
        regKey.SetValue("Count", CStr(Math.Max(hookNum, 0)))
        ' Resets slots j through 029, which clears leftover copies of moved entries and creates
        ' any missing slot.
        While j <= 29 ' The highest slot number possible.
            Dim clearRegKey As Microsoft.Win32.RegistryKey = regKey.CreateSubKey(j.ToString("000"))
            clearRegKey.SetValue("Caption", "")
            clearRegKey.SetValue("Description", "")
            clearRegKey.SetValue("HookType", "0")
            clearRegKey.SetValue("ObjectName", "")
            clearRegKey.SetValue("Parameter", "0")
            clearRegKey.Close()
            j += 1
        End While
        regKey.Close()

    End Sub


End Class
