''' <summary>
''' How the diagnostic tools panel is shown; Off (0) hides it.
''' </summary>
Public Enum genmDiagToolsMode
    Off = 0
    Minimal = 4
    Advanced = 6
    AdminAdvanced = 7
    ErrorCondition = 8
    ' Aliases of the members above. Off is the toolbar hidden (the layout leaves its room only
    ' when the mode is not Off or Normal), Advanced the toolbar with its start and close buttons
    ' (the builder bar's and the hot keys' first step), AdminAdvanced every tool (Ctrl+Alt+Shift+D,
    ' the diagnostics hot key, ShowAll).
    genmDiagToolsModeAdminAdvanced = AdminAdvanced
    constDIAG_TOOLS_ONALTDIAG = AdminAdvanced
    menmDiagToolsModeDialog = AdminAdvanced
    Dialog = AdminAdvanced
    ShowAll = AdminAdvanced
    genmDiagToolsModeAdvanced = Advanced
    constDIAG_TOOLS_ONALTTAB = Advanced
    menmDiagToolsModeVisible = Advanced
    Shown = Advanced
    genmDiagToolsModeBasic = Off
    Basic = Off
    menmDiagToolsModeHidden = Off
    Hidden = Off
    Minimized = Off
    constDIAG_TOOLS_OFF = Off
    enumOff = Off
    menmDiagToolsOff = Off
    None = Off
    Normal = Off
    Standard = Off
    genmDiagToolsMode_ErrorCondition = ErrorCondition
End Enum
