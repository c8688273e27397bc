Public Enum genmTargetImageType
   ''' <summary>
   ''' Unknown is 0, so an unset target names neither an open image nor a file.
   ''' </summary>
   Unknown
   OpenImage
   ImageFile
   ' Meanings the parts name that the members above did not hold.
   enmTargetImageType_FullScreen = 3
   enmTargetImageType_PreviewBox = 4
   ImageViewer = 5
   img_TargetImageTypeDisplayOnlyImageViewer = 6
   itgBig = 7
   PreviewImage = 8
   Viewer = 9
   ViewerImage = 10
   ' Other names the parts use for the members above; each reads back as that member.
   File = ImageFile
   FileNameProvided = ImageFile
   genmTargetImageType_FILE = ImageFile
   genmTargetImageTypeFile = ImageFile
   enmImageViewer = ImageViewer
   genmTargetImageTypeImageViewer = ImageViewer
   genmTargetImageType_CURRENT = OpenImage
End Enum
