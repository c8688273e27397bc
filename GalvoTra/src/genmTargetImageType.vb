Public Enum genmTargetImageType
   ''' <summary>
   ''' Unknown is 0, so an unset target names neither an open image nor a file.
   ''' </summary>
   Unknown
   OpenImage
   ImageFile
   itgBig = 7
   ' Aliases of the members above.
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
