Partial Public Class PrintReceiptHookImpl
    Inherits BaseHookImpl

End Class
