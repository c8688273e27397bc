Public Enum genmTargetImageType
   ''' <summary>
   ''' Unknown is 0, so an unset target names neither an open image nor a file.
   ''' </summary>
   Unknown
   OpenImage
   ImageFile
   ' Meanings the parts name that the members above did not hold.
   itgBig = 7
   ' Other names the parts use for the members above; each reads back as that member.
   ' The open image in the image viewer (QuaneRio's menus, OpenImage and SaveImage use these).
   enmTargetImageType_FullScreen = OpenImage
   ImageViewer = OpenImage
   img_TargetImageTypeDisplayOnlyImageViewer = OpenImage
   Viewer = OpenImage
   ViewerImage = OpenImage
   ' An image file, worked on in a preview box.
   enmTargetImageType_PreviewBox = ImageFile
   PreviewImage = ImageFile
   File = ImageFile
   FileNameProvided = ImageFile
   genmTargetImageType_FILE = ImageFile
   genmTargetImageTypeFile = ImageFile
   enmImageViewer = ImageViewer
   genmTargetImageTypeImageViewer = ImageViewer
   genmTargetImageType_CURRENT = OpenImage
End Enum
