Imports System.Reflection

''' <summary>
''' The connector assembly (POSConnector.RMS.dll, installed beside this one) that the COM hooks hand their work to.
''' </summary>
Public Class RMSHookAssembly
    Public Shared Function GetConnectorAssembly() As Assembly
        Return Assembly.Load("POSConnector.RMS")
    End Function
End Class
