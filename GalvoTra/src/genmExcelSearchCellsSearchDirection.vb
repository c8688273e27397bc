''' <summary>
''' Only a reverse direction is named, at 1; zero has no member.
''' </summary>
Public Enum genmExcelSearchCellsSearchDirection
    genmExcelSearchCellsSearchDirection_REVERSE = 1
End Enum
