''' <summary>
''' Built-in layouts run from 0 to 7, and add-on layouts start at 100, which leaves a gap between.
''' </summary>
Public Enum genmSplashLayout
   Unknown
   Foxtrot
   FoxtrotLegacy
   FoxtrotAdministrator
   FoxtrotExtender
   FoxtrotLicenseManager
   FoxtrotLegacyExplorer
   FoxtrotSystemInfo
   '-----Add-on layouts-----
   ContentverseEnabler = 100
End Enum
