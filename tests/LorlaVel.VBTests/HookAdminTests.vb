Imports LorlaVel.RMSHooks
Imports Xunit

Public Class HookAdminTests
    <Fact>
    Public Sub LogsThroughTheGivenMethod()
        Dim lines As New List(Of String)
        LorlaVel.Tests.TestEnvironment.Init()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LorlaVel.Tests.TestEnvironment.HooksKey)
        Dim admin As New HookAdmin(AddressOf lines.Add)
        admin.SetCoreHooks()
        Assert.Contains(lines, Function(l) l.StartsWith("Complete: "))
    End Sub
End Class
