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
   FileNameProvided = 5
   genmTargetImageType_CURRENT = 6
   genmTargetImageType_FILE = 7
   ImageViewer = 8
   img_TargetImageTypeDisplayOnlyImageViewer = 9
   itgBig = 10
   PreviewImage = 11
   Viewer = 12
   ViewerImage = 13
   ' Other names the parts use for the members above; each reads back as that member.
   File = genmTargetImageType_FILE
   genmTargetImageTypeFile = genmTargetImageType_FILE
   enmImageViewer = ImageViewer
   genmTargetImageTypeImageViewer = ImageViewer
End Enum
