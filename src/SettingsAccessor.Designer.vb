Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Module SettingsAccessor

	<Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
	Friend ReadOnly Property Settings() As Global.App.My.MySettings
		Get
			Return Global.App.My.MySettings.Default
		End Get
	End Property
End Module
