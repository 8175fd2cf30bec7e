' Exposes per-user on/off switches for the hooks, stored through the base Settings class at the
' User level. A single shared instance is built and loaded the first time Current is read. After
' that, each property reads its key through GetValue with a fallback and writes it back through
' SetValue.
Imports LorlaVel.VSFramework.Base.Configuration

Public Class HookUserSettings
    Inherits LorlaVel.VSFramework.Base.Configuration.Settings
    Private Shared _instance As HookUserSettings = Nothing

    Public Sub New()
        MyBase.New(LorlaVel.VSFramework.Base.Configuration.Settings.Level.User)
    End Sub

    Public Shared ReadOnly Property Current() As HookUserSettings
        Get
            ' Load runs only on this first access, so every later caller of Current gets the same
            ' object and sees values set by earlier callers.
            If _instance Is Nothing Then
                _instance = New HookUserSettings
                _instance.Load()
            End If
            Return _instance
        End Get
    End Property

    Public Property HookOffline() As Boolean
        Get
            ' False is passed as the fallback for this key, while EnableGiftCardSupport below
            ' passes True.
            Return CType(Me.GetValue("HookOffline", False), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue("HookOffline", value)
        End Set
    End Property

    Public Property EnableGiftCardSupport() As Boolean
        Get
            Return CType(Me.GetValue("EnableGiftCardSupport", True), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue("EnableGiftCardSupport", value)
        End Set
    End Property

    Public Property EnableMultipleGiftCards() As Boolean
        Get
            Return CType(Me.GetValue("EnableMultipleGiftCards", False), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue("EnableMultipleGiftCards", value)
        End Set
    End Property
    Public Property EnableGiftCardUI() As Boolean
        Get
            Return CType(Me.GetValue("EnableGiftCardUI", False), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue("EnableGiftCardUI", value)
        End Set
    End Property

End Class
