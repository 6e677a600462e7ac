Option Strict On
Option Explicit On


Namespace My

    <Global.Microsoft.VisualBasic.HideModuleName()>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.SolvaNex.Settings
            Get
                Return Global.SolvaNex.Settings.Default
            End Get
        End Property
    End Module
End Namespace
