''' <summary>
''' Values of the browser target setting, as the parts name them.
''' </summary>
Public Enum genmBrowserTarget
    genmBrowserTargetNone = 0
End Enum
