''' <summary>
''' Status RMS returns from the transaction entry calls the hooks make (SetTaxable).
''' </summary>
Public Enum StatusCodes
    Success = 0
    PrivilegeRequired = 1
End Enum
