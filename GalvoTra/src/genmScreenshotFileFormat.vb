''' <summary>
''' Lists screenshot file formats, numbered from Unknown at 0 through WMF at 6.
''' </summary>
Public Enum genmScreenshotFileFormat
   Unknown
   BMP
   JPEG
   PNG
   GIF
   TIFF
   WMF
End Enum
