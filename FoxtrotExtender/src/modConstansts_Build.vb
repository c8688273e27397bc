Module modConstansts_Build

    ''' <summary>
    ''' Const, so the switch is fixed at compile time; changing any of these needs a rebuild.
    ''' </summary>
    Public Const gblnALVITRO_BRINOVO_BUILD As Boolean = False 'This will set whether Foxtrot is compiled using the partner logos, etc.

    Public Const gblnActivateFTDiagSwitch As Boolean = False

    Public Const gblnPreventFoxtrotOneStartup As Boolean = False 'this option can be used to prevent Foxtrot.exe from starting when Extender is active/installed
    Public Const gblnPreventMsgHooking As Boolean = False 'This option can be set to prevent Foxtrot from hooking and filtering messages

End Module 'modConstansts_Build
