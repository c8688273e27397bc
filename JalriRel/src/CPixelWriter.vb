' Gives pixel-level read and write access to a System.Drawing.Bitmap by copying its locked 32-bit
' ARGB bytes into a managed array. The intended order is to supply a bitmap (Bitmap, Picture or
' BitmapFromHbitmap), call Lock, call GetPixel/SetPixel any number of times, then call Unlock to
' write the array back and release the lock. Colours go in and out as integers with red in the low
' byte, green in the second byte and blue in the third. Picture converts to and from
' stdole.StdPicture through CImageConverter. Errors are traced to Diagnostics when it is set and
' tracing is on, and are otherwise swallowed.
#Region "Compiler Options..."

Option Strict On
Option Explicit On

#End Region

#Region "Imports..."

Imports EvlaRo
Imports GalvoTra

#End Region

<ComClass()> Public Class CPixelWriter

#Region "Declarations..."

	Private mobjDiagnostics As CDiag

	Public Property Diagnostics() As CDiag
		Get
			Diagnostics = mobjDiagnostics
		End Get
		Set(ByVal Value As CDiag)
			mobjDiagnostics = Value
		End Set
	End Property

	' Public modifier to allow access
	Public Property Picture() As stdole.StdPicture
		Get
			' Each read converts the current bitmap again, so edits made after Unlock show up in
			' the next read.
			Return mobjCImageConverter.ImageToStdPicture(mobjBitmap)
		End Get
		Set(ByVal value As stdole.StdPicture)
			mobjBitmap = CType(mobjCImageConverter.StdPictureToImage(value), System.Drawing.Bitmap)
		End Set
	End Property

	Public Property Bitmap() As System.Drawing.Bitmap
		Get
			Bitmap = mobjBitmap
		End Get
		Set(ByVal Value As System.Drawing.Bitmap)
			mobjBitmap = Value
		End Set
	End Property

	Private mobjCImageConverter As CImageConverter
	Private mobjBitmap As System.Drawing.Bitmap
	''' <summary>
	''' True between a successful Lock and the matching Unlock. SetPixel and Unlock do nothing while
	''' it is False.
	''' </summary>
	Private mblnLocked As Boolean
	Private mobjBitmapData As System.Drawing.Imaging.BitmapData
	Private mintBitmapPointer As System.IntPtr
	''' <summary>
	''' Holds a copy of every row, Abs(Stride) times Height bytes, laid out in blue, green, red,
	''' alpha order for each pixel.
	''' </summary>
	Private mbytearrRGBValues() As Byte

#End Region

#Region "Ctor..."

	Public Sub New()
		Try

			mobjCImageConverter = New CImageConverter
			mblnLocked = False

		Catch excep As Exception

		End Try
	End Sub

#End Region

#Region "Methods..."

	Public Sub BitmapFromHbitmap(ByVal intHbitmap As System.IntPtr)
		On Error GoTo ErrorHandler

		' Replaces the held bitmap. Any lock taken on the previous bitmap is left as it was.
		mobjBitmap = System.Drawing.Image.FromHbitmap(intHbitmap)

		On Error Resume Next

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then

				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)

			End If
		End If
		Resume Next

	End Sub

	''' <summary>
	''' Locks the whole image as 32 bits per pixel and copies it row by row. Calling it again
	''' while locked, or with no bitmap, does nothing.
	''' </summary>
	Public Sub Lock()
		On Error GoTo ErrorHandler

		Dim intHeight As Integer
		Dim objRectangle As System.Drawing.Rectangle

		If (mblnLocked Or (mobjBitmap Is Nothing)) Then
			Exit Sub
		End If

		objRectangle = New System.Drawing.Rectangle(0, 0, mobjBitmap.Width, mobjBitmap.Height)
		' Cleared first so that, if LockBits fails, the handler sees Nothing rather than data left
		' over from an earlier lock.
		mobjBitmapData = Nothing
		mobjBitmapData = mobjBitmap.LockBits(objRectangle, System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
		mintBitmapPointer = mobjBitmapData.Scan0
		' The value is a byte count, not a height. For example, a 100x50 image at 4 bytes per
		' pixel has a stride of 400, giving 20000 bytes and indexes 0 to 19999.
		intHeight = CType(System.Math.Abs(mobjBitmapData.Stride) * mobjBitmap.Height, Integer)
		ReDim mbytearrRGBValues(intHeight - 1)
		' The source pointer moves by the signed stride from Scan0, while the array offset uses
		' Abs, so row 0 always lands at offset 0 whichever way the rows run in memory.
		For intCount As Integer = 0 To mobjBitmapData.Height - 1
			' copy one row into the byte array
			System.Runtime.InteropServices.Marshal.Copy(New System.IntPtr(mobjBitmapData.Scan0.ToInt64 + (intCount * mobjBitmapData.Stride)), _
														mbytearrRGBValues, _
														System.Math.Abs(intCount * mobjBitmapData.Stride), _
														System.Math.Abs(mobjBitmapData.Stride))
		Next intCount
		mblnLocked = True

		On Error Resume Next

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then

				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)

			End If
		End If
		' If LockBits failed, resuming would dereference Nothing on the following lines, so the
		' method leaves instead.
		If (mobjBitmapData Is Nothing) Then
			Exit Sub
		End If
		Resume Next

	End Sub

	Public Sub Unlock(ByVal blnDirty As Boolean)
		On Error GoTo ErrorHandler

		If (Not mblnLocked Or mobjBitmap Is Nothing) Then
			Exit Sub
		End If

		' Writes every row back, changed or not, mirroring Lock's offsets. UnlockBits must follow,
		' otherwise the bitmap stays locked.
		For intRow As Integer = 0 To mobjBitmapData.Height - 1
			' copy all the values
			Dim intArrayRow As Integer = (intRow * mobjBitmapData.Stride)
			Dim ptr As New System.IntPtr(mobjBitmapData.Scan0.ToInt64 + (intRow * mobjBitmapData.Stride))
			System.Runtime.InteropServices.Marshal.Copy(mbytearrRGBValues, System.Math.Abs(intArrayRow), ptr, System.Math.Abs(mobjBitmapData.Stride))
		Next intRow
		mobjBitmap.UnlockBits(mobjBitmapData)
		mblnLocked = False

		On Error Resume Next

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then

				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)

			End If
		End If
		Resume Next

	End Sub

	Public Function GetPixel(ByVal intX As Integer, ByVal intY As Integer) As Integer
		On Error GoTo ErrorHandler

		Dim intIndex As Integer
		Dim intB As Integer
		Dim intG As Integer
		Dim intR As Integer

		' Expects Lock to have run. For example, with stride 400, x=3 and y=2, the index is
		' 800+12=812, and bytes 812 to 814 are blue, green and red.
		intIndex = CType(System.Math.Abs(intY * mobjBitmapData.Stride) + intX * 4, Integer)
		intB = mbytearrRGBValues(intIndex)
		intG = mbytearrRGBValues(intIndex + 1)
		intR = mbytearrRGBValues(intIndex + 2)

		' Packs the value as blue*65536 + green*256 + red. For example, B=16, G=32 and R=48 give
		' 1056816.
		GetPixel = CType(intB * 65536.0 + intG * 256.0 + intR, Integer)

		On Error Resume Next

		Exit Function

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then

				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)

			End If
		End If
		Resume Next

	End Function

	Public Sub SetPixel(ByVal intX As Integer, ByVal intY As Integer, ByVal intColor As Integer)
		On Error GoTo ErrorHandler

		Dim intR As Integer
		Dim intG As Integer
		Dim intB As Integer

		' Reverses GetPixel's packing and ignores the top byte. For example, 1056816 yields R=48,
		' G=8192\256=32 and B=1048576\65536=16.
		intR = CType(intColor And 255, Integer)
		intG = CType(intColor And 65280, Integer) \ 256
		intB = CType(intColor And 16711680, Integer) \ 65536
		SetPixel(intX, intY, intR, intG, intB)

		On Error Resume Next

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then

				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)

			End If
		End If
		Resume Next

	End Sub

	Public Sub SetPixel(ByVal intX As Integer, ByVal intY As Integer, ByVal intR As Integer, ByVal intG As Integer, ByVal intB As Integer)
		On Error GoTo ErrorHandler

		Dim intIndex As Integer

		' Without a lock there is no array to write into, so the call does nothing.
		If (Not mblnLocked Or mobjBitmap Is Nothing) Then
			Exit Sub
		End If

		intIndex = CType(System.Math.Abs(intY * mobjBitmapData.Stride) + intX * 4, Integer)
		' Only the blue, green and red bytes are written, so the alpha byte copied in by Lock is
		' written back unchanged. A component outside 0 to 255 fails the Byte conversion, and the
		' error is traced.
		mbytearrRGBValues.SetValue(CType(intB, Byte), intIndex)
		mbytearrRGBValues.SetValue(CType(intG, Byte), intIndex + 1)
		mbytearrRGBValues.SetValue(CType(intR, Byte), intIndex + 2)

		On Error Resume Next

		Exit Sub

ErrorHandler:
		Dim intErrNum As Integer
		Dim strErrDesc As String

		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Not (mobjDiagnostics Is Nothing) Then
			If (mobjDiagnostics.IsTraceOn) Then

				mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.genmErrorText)

			End If
		End If
		Resume Next

	End Sub

#End Region

End Class
