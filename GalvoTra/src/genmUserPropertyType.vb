''' <summary>
''' Numbers user properties from Unknown 0 to CannotChangePW 11; Password_Change_Required shares
''' value 10 with MustChangePW, so the two compare equal.
''' </summary>
Public Enum genmUserPropertyType
    Unknown = 0
    ProfileType = 1
    UserName = 2
    Password = 3
    UserAccessLevel = 4
    Disabled = 5
    Locked = 6
    UserGUID = 7
    RecentDocPathsGUID = 8
    SystemAccount = 9
    MustChangePW = 10
    CannotChangePW = 11
    ' Aliases of the members above.
    Password_Change_Required = MustChangePW
End Enum
