' Declares three parameterless delegate types visible only within the assembly.
Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

    Friend Delegate Sub InputHook()
    Friend Delegate Sub NotifyHandler()
    Friend Delegate Sub CallbackHandler()

End Class
