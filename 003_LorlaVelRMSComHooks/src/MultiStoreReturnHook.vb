Imports System.Runtime.InteropServices
Imports LorlaVel.RMSHooks

<Guid("627707B9-0C6A-45AF-9CBD-244575A0FC13"), _
ComVisible(True), _
ProgId("LorlaVel.RMSComHooks.MultiStoreReturnHook")> _
   Public Class MultiStoreReturnHook
    ''' <summary>
    ''' A new MultiStoreReturnHookImpl is made on the session for each call, and its Process result
    ''' is the answer given to COM.
    ''' </summary>
    Public Function Process(session As Object) As Boolean
        Return New MultiStoreReturnHookImpl(session).Process()
    End Function
End Class
