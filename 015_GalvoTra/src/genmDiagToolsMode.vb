''' <summary>
''' Values of the diag tools mode setting, as the parts name them.
''' </summary>
Public Enum genmDiagToolsMode
    None = 0
    constDIAG_TOOLS_OFF = 1
    constDIAG_TOOLS_ONALTDIAG = 2
    constDIAG_TOOLS_ONALTTAB = 3
    genmDiagToolsMode_ErrorCondition = 4
    genmDiagToolsModeAdminAdvanced = 5
    genmDiagToolsModeAdvanced = 6
    genmDiagToolsModeBasic = 7
    Hidden = 8
    menmDiagToolsModeDialog = 9
    menmDiagToolsModeHidden = 10
    menmDiagToolsModeVisible = 11
    menmDiagToolsOff = 12
    Minimal = 13
    Minimized = 14
    Normal = 15
    Off = 16
    ShowAll = 17
    Shown = 18
    Standard = 19
    ' Other names the parts use for the members above; each reads back as that member.
    enumOff = Off
End Enum
