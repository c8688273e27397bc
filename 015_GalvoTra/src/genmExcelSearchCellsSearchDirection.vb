''' <summary>
''' Values of the excel search cells search direction setting, as the parts name them.
''' </summary>
Public Enum genmExcelSearchCellsSearchDirection
    genmExcelSearchCellsSearchDirection_REVERSE = 1
End Enum
