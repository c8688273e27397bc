''' <summary>
''' Values of the drop zone sub menu mode setting, as the parts name them.
''' </summary>
Public Enum genmDropZoneSubMenuMode
    genmDropZoneSubMenuMode_Cells = 1
    genmDropZoneSubMenuMode_Columns = 2
    genmDropZoneSubMenuMode_Rows = 3
End Enum
