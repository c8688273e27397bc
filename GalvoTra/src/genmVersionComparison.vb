''' <summary>
''' Numbering starts at 1, so a zero value matches no comparison.
''' </summary>
Public Enum genmVersionComparison
    IsLessThan = 1              ' Less than
    IsLessThanOrEqualTo = 2     ' Less than or equal to
    IsGreaterThan = 3           ' Greater than
    IsGreaterThanOrEqualTo = 4  ' Greater than or equal to
    IsEqualTo = 5               ' Equal to
    IsNotEqualTo = 6            ' Not equal to
End Enum
