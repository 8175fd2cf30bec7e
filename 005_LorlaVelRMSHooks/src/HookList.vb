''' <summary>
''' Bit flags naming hook groups; values combine with Or, None means none.
''' </summary>
<Flags>
Public Enum HookList
    None = 0
    Director = 1
    Discounting = 2
    CustomerView = 4
    GiftCards = 8
    Shipping = 16
    EmailRegistration = 32
    LoyaltyTender = 64
End Enum
