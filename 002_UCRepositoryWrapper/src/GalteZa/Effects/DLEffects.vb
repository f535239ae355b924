' Applies image and window effects with System.Drawing and Windows Forms: colour adjustments
' (greyscale, brightness, negative, xor, blends, pixelate, block blur, neighbourhood averaging), a
' number badge on an icon, a drop shadow, and animated fades and slides of forms and labels. Most
' per-pixel methods walk the bitmap with GetPixel and SetPixel, while the "Fast" methods lock the
' bits, copy them into a byte array, edit the B, G, R bytes and copy the result into a new bitmap
' of the same format. Colour mixing goes through CalcColorDiff, which the blend, fade, tint and
' blur methods all share. Caught exceptions go to ReportError, which forwards them only when WR
' was set, usually by the second constructor. ImageChangeBrightness, NegativeImage and XorImage
' change the bitmap they are given, while most other image methods draw into a clone or a new
' bitmap.
Imports System.Drawing.Imaging

Namespace GalteZa.Effects

	Public Class DLEffects

#Region "Members"
		''' <summary>
		''' Chooses where DropShadow places the shadow. BOTTOM_RIGHT draws straight, and the other
		''' three values flip the shadowed background before the source is drawn.
		''' </summary>
		Enum ShadowDirections
			TOP_RIGHT = 1

			BOTTOM_RIGHT = 2

			BOTTOM_LEFT = 3

			TOP_LEFT = 4
		End Enum

		''' <summary>
		''' Effect used by SwapForms. The third value both fades and slides, with opacity falling by
		''' 0.01 per slide step.
		''' </summary>
		Enum SwapEffectEnum
			SwapEffectFadeOutFadeIn = 1
			SwapEffectScrollOutScrollIn = 2
			SwapEffectFadeOutFadeInScrollOutScrollIn = 3
		End Enum

		Enum SwapDirectionEnum
			ToTheLeft = 0
			ToTheRight = 1
		End Enum

		''' <summary>
		''' Logger wrapper used by ReportError. While it is Nothing, caught errors are dropped
		''' without any report.
		''' </summary>
		Public Property WR As Common.DLProjectWrapper

#End Region

#Region "Functions"

		''' <summary>
		''' Works on a clone, so theImage is not changed. It fills and outlines a 14x14 circle at
		''' (1,1), which suits a 16-pixel icon, and writes the number in 7-point bold Arial. If an
		''' exception is thrown, the error is reported and the clone is returned as far as it was
		''' drawn.
		''' </summary>
		Public Function embedNumberInIcon(thenumber As Integer, theImage As Bitmap, Optional BackColor As System.Drawing.Brush = Nothing,
										  Optional ForeColor As System.Drawing.Brush = Nothing, Optional BorderColor As System.Drawing.Brush = Nothing) As Bitmap

			Dim retimage As Bitmap = CType(theImage.Clone, Bitmap)
			Dim g As Graphics
			Dim thePoint As System.Drawing.PointF
			Dim myborderpen As Pen
			Try

				' The order matters here: BorderColor falls back to ForeColor after ForeColor has
				' got its own default, so with no arguments the border is white.
				If (BackColor Is Nothing) Then BackColor = Brushes.Red
				If (ForeColor Is Nothing) Then ForeColor = Brushes.White
				If (BorderColor Is Nothing) Then BorderColor = ForeColor
				g = Graphics.FromImage(retimage)
				g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

				g.FillEllipse(BackColor, New Rectangle(1, 1, 14, 14))
				myborderpen = New Pen(BorderColor)
				g.DrawEllipse(myborderpen, New Rectangle(1, 1, 14, 14))

				' One digit starts at x 4.5 so it sits near the circle's centre. Two or more
				' digits start at x 1 to fit the 14-pixel width, so 7 starts at 4.5 and 12 starts
				' at 1.
				If (thenumber < 10) Then
					thePoint = New System.Drawing.PointF(4.5, 3)
				Else
					thePoint = New System.Drawing.PointF(1, 3)
				End If

				g.DrawString(thenumber.ToString, New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Bold), ForeColor, thePoint)
			Catch ex As Exception
				ReportError(ex)
			End Try
			Return retimage
		End Function

		''' <summary>
		''' Converts to grey by averaging R, G and B and keeps each pixel's alpha. With Level 255
		''' each pixel becomes exactly that grey. With a smaller Level each channel moves at most
		''' Level units toward the grey through NumberTowardsRange, which gives a partial
		''' desaturation. On an exception the error is reported and Nothing is returned.
		''' </summary>
		Public Function MakeImageBlackAndWhite(img As Bitmap, Optional ByVal TransparencyKey As Color = Nothing, Optional ByVal Level As Integer = 255) As Bitmap

			Try

				Dim retmap As Bitmap
				Dim NewValue As Integer, pixelColor As Color
				Dim X As Integer, y As Integer, r As Byte, g As Byte, b As Byte
				Dim ex As Exception
				Try
					retmap = img.Clone
					If (Not (img Is Nothing)) Then

						For X = 0 To img.Width - 1
							For Y = 0 To img.Height - 1
								pixelColor = retmap.GetPixel(X, Y)
								' Pixels that are fully transparent black, ARGB (0,0,0,0), are
								' skipped and stay as they are in the clone.
								If pixelColor <> Color.FromArgb(0, 0, 0, 0) Then
									' CInt widens the sum so it cannot overflow Byte. For example,
									' (200,100,30) sums to 330 and 330 / 3 gives 110. The Double
									' result is rounded when it is stored in the Integer.
									NewValue = (CInt(pixelColor.R) + pixelColor.G + pixelColor.B) / 3
									If (Level = 255) Then
										retmap.SetPixel(X, Y, Color.FromArgb(pixelColor.A, NewValue, NewValue, NewValue))
									Else
										r = pixelColor.R
										g = pixelColor.G
										b = pixelColor.B
										' Worked example with Level 20 and grey 110: R 200 becomes
										' 180 (200 minus 20 is still above 110), G 100 becomes 110
										' (100 plus 20 would overshoot, so it clamps), and B 30
										' becomes 50.
										r = NumberTowardsRange(r, NewValue, Level)
										g = NumberTowardsRange(g, NewValue, Level)
										b = NumberTowardsRange(b, NewValue, Level)
										retmap.SetPixel(X, Y, Color.FromArgb(pixelColor.A, r, g, b))
									End If
								End If
							Next Y
						Next X

					End If
					Return retmap
				Catch ex
					ReportError(ex)
				End Try
			Finally
			End Try
			Return Nothing
		End Function

		''' <summary>
		''' A positive percent moves each channel toward 255 by that share of its remaining
		''' headroom. A negative percent scales each channel toward 0. The range is -100 to 100.
		''' Outside that range the Byte conversions overflow, the error is reported, and InColor is
		''' returned unchanged because retColor still holds it.
		''' </summary>
		Function ColorSetBrightness(ByVal InColor As Color, ByVal BrightnessBalancePercent As Short, Optional MinimumColor As Color = Nothing) As Color
			Dim retColor As Color = InColor
			Dim NewR As Byte, NewG As Byte, NewB As Byte
			Dim ex As Exception
			Try
				NewR = retColor.R
				NewG = retColor.G
				NewB = retColor.B

				If BrightnessBalancePercent >= 0 Then
					' Example: R 100 at +50 adds 155*50/100 = 77.5, which CByte rounds to 78,
					' giving 178.
					NewR = NewR + CByte((255 - NewR) * BrightnessBalancePercent / 100)
					NewG = NewG + CByte((255 - NewG) * BrightnessBalancePercent / 100)
					NewB = NewB + CByte((255 - NewB) * BrightnessBalancePercent / 100)
				Else
					' Byte times Short is computed as Short, and 255 * -100 = -25500 still fits.
					' Example: R 100 at -50 gives 100 + (-5000 / 100) = 50.
					NewR = CByte(NewR + CShort(NewR * BrightnessBalancePercent) / 100)
					NewG = CByte(NewG + CShort(NewG * BrightnessBalancePercent) / 100)
					NewB = CByte(NewB + CShort(NewB * BrightnessBalancePercent) / 100)
					' The floor applies only when darkening, and only when a colour other than the
					' default empty Color is passed. Each channel is raised separately to at least
					' MinimumColor's value.
					If MinimumColor <> Nothing Then
						If NewR < MinimumColor.R Then NewR = MinimumColor.R
						If NewG < MinimumColor.G Then NewG = MinimumColor.G
						If NewB < MinimumColor.B Then NewB = MinimumColor.B
					End If
				End If

				retColor = Color.FromArgb(InColor.A, NewR, NewG, NewB)

			Catch ex
				ReportError(ex)
			End Try
			Return retColor
		End Function

		''' <summary>
		''' Same arithmetic as ColorSetBrightness, but on loose bytes; A is passed through
		''' untouched. The result is {A, R, G, B}. If a conversion overflows, the original bytes
		''' built on the declaration line are returned.
		''' </summary>
		Function ColorSetBrightnessARGB(ByVal A As Byte, ByVal R As Byte, ByVal G As Byte, ByVal B As Byte, ByVal BrightnessBalancePercent As Short, Optional MinimumColor As Color = Nothing) As Byte()
			Dim NewR As Byte, NewG As Byte, NewB As Byte
			Dim ex As Exception
			Dim retcoloraggrigate As Byte() = {A, R, G, B}

			Try
				NewR = R
				NewG = G
				NewB = B

				If BrightnessBalancePercent >= 0 Then
					NewR = NewR + CByte((255 - NewR) * BrightnessBalancePercent / 100)
					NewG = NewG + CByte((255 - NewG) * BrightnessBalancePercent / 100)
					NewB = NewB + CByte((255 - NewB) * BrightnessBalancePercent / 100)
				Else
					NewR = CByte(NewR + CShort(NewR * BrightnessBalancePercent) / 100)
					NewG = CByte(NewG + CShort(NewG * BrightnessBalancePercent) / 100)
					NewB = CByte(NewB + CShort(NewB * BrightnessBalancePercent) / 100)
					If MinimumColor <> Nothing Then
						If NewR < MinimumColor.R Then NewR = MinimumColor.R
						If NewG < MinimumColor.G Then NewG = MinimumColor.G
						If NewB < MinimumColor.B Then NewB = MinimumColor.B
					End If
				End If

				retcoloraggrigate = {A, NewR, NewG, NewB}
			Catch ex
				ReportError(ex)
			End Try
			Return retcoloraggrigate
		End Function

		''' <summary>
		''' Changes img itself and returns the same object, one ColorSetBrightness call per pixel.
		''' Defaulting MinimumColor to Black gives a zero floor, so darkening can reach 0. A Nothing
		''' img is returned as Nothing without work.
		''' </summary>
		Function ImageChangeBrightness(ByVal img As Bitmap, ByVal BrightnessBalancePercent As Integer, Optional MinimumColor As Color = Nothing) As Bitmap
			Dim retimage As Bitmap = img

			Dim pixelcolor As Color
			Dim X As Integer, y As Integer
			Dim ex As Exception
			Try
				If MinimumColor = Nothing Then MinimumColor = Color.Black

				If (Not (img Is Nothing)) Then

					For X = 0 To img.Width - 1
						For y = 0 To img.Height - 1
							pixelcolor = retimage.GetPixel(X, y)
							retimage.SetPixel(X, y, ColorSetBrightness(pixelcolor, BrightnessBalancePercent, MinimumColor))
						Next y
					Next X

				End If

			Catch ex
				ReportError(ex)
			End Try
			Return retimage
		End Function

		''' <summary>
		''' Leaves img untouched and returns a new bitmap in the same pixel format. Each pixel is
		''' read as at least three bytes in B, G, R order, so formats of 24 bits or more are
		''' assumed. MinimumColor is not defaulted here, so no floor applies unless a colour is
		''' passed. img.Width is read before the Try, so a Nothing img throws to the caller.
		''' </summary>
		Function ImageChangeBrightnessFast(ByVal img As Bitmap, ByVal BrightnessBalancePercent As Integer, Optional MinimumColor As Color = Nothing) As Bitmap
			Dim ex As Exception
			Dim retImage As New Bitmap(img.Width, img.Height, img.PixelFormat)
			Try

				'lock the original bitmap in memory
				Dim imgRectangle As New Rectangle(0, 0, img.Width, img.Height)
				Dim imgBitmapData_in As System.Drawing.Imaging.BitmapData = img.LockBits(imgRectangle, System.Drawing.Imaging.ImageLockMode.ReadOnly, img.PixelFormat)

				'copy the bitmap to byte array
				Dim imgByteCount_in As Int32 = Math.Abs(imgBitmapData_in.Stride) * img.Height
				Dim imgPixels_in((imgByteCount_in) - 1) As Byte

				'get address of first line
				Dim imgPtr_in As IntPtr = imgBitmapData_in.Scan0
				'Copy from memory to array.
				System.Runtime.InteropServices.Marshal.Copy(imgPtr_in, imgPixels_in, 0, imgByteCount_in)

				' loop over the pixels of each row: iBpp bytes each, in B, G, R (, A) order, and the
				' row padded up to the stride. Alpha is left as it is.
				Dim iBpp As Integer = Image.GetPixelFormatSize(img.PixelFormat) \ 8
				' The absolute stride is used because rows are padded. For example, a 3-pixel-wide
				' 24bpp row uses 9 bytes but has a stride of 12.
				Dim iStride As Integer = Math.Abs(imgBitmapData_in.Stride)
				For y = 0 To img.Height - 1
					' With width 3, 3 bytes per pixel and stride 12, row 1 visits offsets 12, 15
					' and 18, and the padding bytes 21 to 23 are skipped.
					For loopCounter = y * iStride To y * iStride + (img.Width - 1) * iBpp Step iBpp

						' The bytes are reordered from B, G, R in memory to the R, G, B
						' parameters. The 255 alpha only fills the array slot, because index 0 is
						' never written back. Indexes 1 to 3 map to offsets +2, +1 and +0.
						Dim updatedColor As Byte() = ColorSetBrightnessARGB(255, imgPixels_in(loopCounter + 2), imgPixels_in(loopCounter + 1), imgPixels_in(loopCounter), BrightnessBalancePercent, MinimumColor)

						imgPixels_in(loopCounter) = updatedColor(3)
						imgPixels_in(loopCounter + 1) = updatedColor(2)
						imgPixels_in(loopCounter + 2) = updatedColor(1)
					Next
				Next

				'lock the blank bitmap
				Dim imgBitmapData_out As System.Drawing.Imaging.BitmapData = retImage.LockBits(imgRectangle, System.Drawing.Imaging.ImageLockMode.WriteOnly, img.PixelFormat)
				Dim imgPtr_out As IntPtr = imgBitmapData_out.Scan0
				' Copy the byte array to the blank memory bitmap.
				System.Runtime.InteropServices.Marshal.Copy(imgPixels_in, 0, imgPtr_out, imgByteCount_in)


				' unlock bitmaps
				img.UnlockBits(imgBitmapData_in)
				retImage.UnlockBits(imgBitmapData_out)

			Catch ex
				ReportError(ex, "FX.ImageChangeBrightnessFast")
			End Try
			Return retImage
		End Function

		''' <summary>
		''' Inverts each colour channel while keeping alpha: |c - 255| equals 255 - c, so 30 becomes
		''' 225. The subtraction is done as Integer, so it cannot overflow Byte.
		''' </summary>
		Private Function ColorSetNegative(ByVal InColor As Color) As Color
			Dim NewR As Byte, NewG As Byte, NewB As Byte
			NewR = InColor.R
			NewG = InColor.G
			NewB = InColor.B
			ColorSetNegative = Color.FromArgb(InColor.A, Math.Abs(NewR - 255), Math.Abs(NewG - 255), Math.Abs(NewB - 255))
		End Function

		''' <summary>
		''' Inverts img itself and returns the same object.
		''' </summary>
		Function NegativeImage(ByVal img As Bitmap) As Bitmap
			Dim back As Color
			For widthCounter = 0 To img.Width - 1
				For heightCounter = 0 To img.Height - 1
					back = img.GetPixel(widthCounter, heightCounter)
					img.SetPixel(widthCounter, heightCounter, ColorSetNegative(back))
				Next
			Next
			Return img
		End Function

		''' <summary>
		''' Moves TheNumber toward TheDesiredNumber by TheDIff at most and never past it; equal
		''' values come back unchanged. Examples: (200, 110, 20) gives 180, and (100, 110, 20) gives
		''' 110.
		''' </summary>
		Private Function NumberTowardsRange(ByVal TheNumber As Integer, ByVal TheDesiredNumber As Integer, ByVal TheDIff As Integer)
			Dim retnumber As Integer = TheNumber

			If TheNumber < TheDesiredNumber And (TheNumber + TheDIff) < TheDesiredNumber Then
				retnumber = TheNumber + TheDIff
			ElseIf TheNumber < TheDesiredNumber And (TheNumber + TheDIff) >= TheDesiredNumber Then
				retnumber = TheDesiredNumber
			ElseIf TheNumber > TheDesiredNumber And (TheNumber - TheDIff) > TheDesiredNumber Then
				retnumber = TheNumber - TheDIff
			ElseIf TheNumber > TheDesiredNumber And (TheNumber - TheDIff) <= TheDesiredNumber Then
				retnumber = TheDesiredNumber
			End If
			Return retnumber
		End Function

#End Region

#Region "fade"

		''' <summary>
		''' Tags every report with the source "DLEffects" at error severity. If WR is Nothing, the
		''' exception is dropped.
		''' </summary>
		Private Sub ReportError(Ex As Exception, Optional ExtraString As String = "")
			If Not (WR Is Nothing) Then
				Call WR.ReportError(Ex, "DLEffects", GalteZa.DLLogger.LogSeverity_Enum.LogSeverity_Error, False, Nothing)
			End If
		End Sub

		''' <summary>
		''' Moves linearly from Col1 toward Col2 by Balance percent. Balance below 0 returns Col1
		''' and above 100 returns Col2. Example: Col1 200, Col2 100 at Balance 30 gives a gap of
		''' 100, a step of 30, and a result of 170. The largest product, 255 * 100, fits in Short.
		''' </summary>
		Function CalcColorDiff(ByVal Col1 As Short, ByVal Col2 As Short, ByVal Balance As Short) As Byte
			Dim ColorDiff As Byte = 0

			If Balance < 0 Then Return CByte(Col1)
			If Balance > 100 Then Return CByte(Col2)
			If Col1 = Col2 Then Return CByte(Col1)

			ColorDiff = CByte(Math.Abs(Col1 - Col2))
			ColorDiff = CByte(CShort(ColorDiff * Balance) / 100)
			If Col2 > Col1 Then
				ColorDiff = CShort(Col1 + ColorDiff)
			Else
				ColorDiff = CShort(Col1 - ColorDiff)
			End If
			Return ColorDiff
		End Function

		''' <summary>
		''' Returns a 32bpp ARGB bitmap of the requested size.
		''' </summary>
		Public Function CreateEmptyBitmap(ByVal width As Integer, ByVal height As Integer, ByVal col As Color) As Bitmap
			Return New Bitmap(width, height, 0, Imaging.PixelFormat.Format32bppArgb, IntPtr.Zero)
		End Function

		''' <summary>
		''' Mixes each B, G and R byte of img1 toward img2 by Balance percent; img1's alpha byte is
		''' kept. Only the overlapping area is blended, so 100x50 and 80x60 give an 80x50 result in
		''' img1's format. img2 is indexed with img1's stride and byte layout, so both images are
		''' expected to share a pixel format.
		''' </summary>
		Function BlendImageFast(ByVal img1 As Bitmap, ByVal img2 As Bitmap, Optional ByVal Balance As Integer = 50,
								   Optional ByVal TransparentColor As Color = Nothing) As Bitmap


			'fast blend using memory bits
			Dim imgWidth As Integer, imgHeight As Integer

			If img2.Width > img1.Width Then
				imgWidth = img1.Width
			Else
				imgWidth = img2.Width
			End If

			If img2.Height > img1.Height Then
				imgHeight = img1.Height
			Else
				imgHeight = img2.Height
			End If
			Dim retImage As New Bitmap(imgWidth, imgHeight, img1.PixelFormat)
			Try

				'lock the original bitmap in memory
				Dim imgRectangle As New Rectangle(0, 0, imgWidth, imgHeight)
				Dim imgBitmapData1 As System.Drawing.Imaging.BitmapData = img1.LockBits(imgRectangle, System.Drawing.Imaging.ImageLockMode.ReadOnly, img1.PixelFormat)
				'copy the bitmap to byte array
				Dim imgByteCount1 As Int32 = Math.Abs(imgBitmapData1.Stride) * imgHeight
				Dim imgPixels1((imgByteCount1) - 1) As Byte
				'get address of first line
				Dim imgPtr1 As IntPtr = imgBitmapData1.Scan0
				'Copy from memory to array.
				System.Runtime.InteropServices.Marshal.Copy(imgPtr1, imgPixels1, 0, imgByteCount1)

				'lock the original bitmap2 in memory
				Dim imgBitmapData2 As System.Drawing.Imaging.BitmapData = img2.LockBits(imgRectangle, System.Drawing.Imaging.ImageLockMode.ReadOnly, img2.PixelFormat)
				'copy the bitmap to byte array
				Dim imgByteCount2 As Int32 = Math.Abs(imgBitmapData2.Stride) * imgHeight
				Dim imgPixels2((imgByteCount2) - 1) As Byte
				'get address of first line
				Dim imgPtr2 As IntPtr = imgBitmapData2.Scan0
				'Copy from memory to array.
				System.Runtime.InteropServices.Marshal.Copy(imgPtr2, imgPixels2, 0, imgByteCount2)

				Dim imageLoopCounter As Integer
				' Each row holds imgWidth pixels of iBpp bytes, in B, G, R (, A) order, padded up to
				' the stride. The colour bytes are blended; img1's alpha is kept.
				Dim iBpp As Integer = Image.GetPixelFormatSize(img1.PixelFormat) \ 8
				Dim iStride As Integer = Math.Abs(imgBitmapData1.Stride)
				For y = 0 To imgHeight - 1
					For imageLoopCounter = y * iStride To y * iStride + (imgWidth - 1) * iBpp Step iBpp
						imgPixels1(imageLoopCounter) = CalcColorDiff(imgPixels1(imageLoopCounter), imgPixels2(imageLoopCounter), Balance)
						imgPixels1(imageLoopCounter + 1) = CalcColorDiff(imgPixels1(imageLoopCounter + 1), imgPixels2(imageLoopCounter + 1), Balance)
						imgPixels1(imageLoopCounter + 2) = CalcColorDiff(imgPixels1(imageLoopCounter + 2), imgPixels2(imageLoopCounter + 2), Balance)
					Next
				Next

				'lock the blank bitmap
				Dim imgBitmapData_done As System.Drawing.Imaging.BitmapData = retImage.LockBits(imgRectangle, System.Drawing.Imaging.ImageLockMode.WriteOnly, img1.PixelFormat)
				Dim imgPtr_done As IntPtr = imgBitmapData_done.Scan0
				' Copy the affected byte array to the blank memory bitmap.
				System.Runtime.InteropServices.Marshal.Copy(imgPixels1, 0, imgPtr_done, imgByteCount1)

				img1.UnlockBits(imgBitmapData1)
				img2.UnlockBits(imgBitmapData2)
				retImage.UnlockBits(imgBitmapData_done)

			Catch ex As Exception
				ReportError(ex, "FX.BlendImageFast")
			End Try
			Return retImage
		End Function


		''' <summary>
		''' Balance 0 and 100 return img1 or img2 itself rather than a copy, so the caller may get
		''' back its own bitmap. Otherwise the result covers the smaller width and height. Colour
		''' channels blend by Balance, and alpha is the plain average of both images, so 255 and 0
		''' give 128.
		''' </summary>
		Function BlendImage(ByVal img1 As Bitmap, ByVal img2 As Bitmap, Optional ByVal Balance As Integer = 50,
							Optional ByVal TransparentColor As Color = Nothing) As Bitmap
			Dim newcolor, diffcolor1, DiffColor2 As Color
			Dim R, G, B, alpha As Byte
			Dim imgWidth As Integer, imgHeight As Integer
			Dim retimage As Bitmap

			If Balance = 0 Then Return img1
			If Balance = 100 Then Return img2

			If img2.Width > img1.Width Then
				imgWidth = img1.Width
			Else
				imgWidth = img2.Width
			End If

			If img2.Height > img1.Height Then
				imgHeight = img1.Height
			Else
				imgHeight = img2.Height
			End If

			retimage = New Bitmap(imgWidth, imgHeight)

			For widthCounter = 0 To imgWidth - 1
				For heightCounter = 0 To imgHeight - 1
					diffcolor1 = img1.GetPixel(widthCounter, heightCounter)
					DiffColor2 = img2.GetPixel(widthCounter, heightCounter)

					R = CalcColorDiff(diffcolor1.R, DiffColor2.R, Balance)
					G = CalcColorDiff(diffcolor1.G, DiffColor2.G, Balance)
					B = CalcColorDiff(diffcolor1.B, DiffColor2.B, Balance)
					alpha = diffcolor1.A / 2 + DiffColor2.A / 2

					newcolor = Color.FromArgb(alpha, R, G, B)

					' Pixels whose img1 colour equals TransparentColor are not written and keep
					' the new bitmap's initial value. With the default argument, colours from
					' GetPixel never equal the empty Color, so every pixel is written.
					If diffcolor1 <> TransparentColor Then
						retimage.SetPixel(widthCounter, heightCounter, newcolor)
					End If
				Next
			Next
			Return retimage
		End Function

		''' <summary>
		''' Blends two colours per channel through CalcColorDiff. The result is always opaque, so
		''' both alphas are ignored.
		''' </summary>
		Function CalcColorDiffFull(ByVal clr1 As Color, ByVal clr2 As Color, ByVal Balance As Integer) As Color
			Dim R, G, B As Byte
			R = CalcColorDiff(clr1.R, clr2.R, Balance)
			G = CalcColorDiff(clr1.G, clr2.G, Balance)
			B = CalcColorDiff(clr1.B, clr2.B, Balance)
			Return Color.FromArgb(255, R, G, B)
		End Function

		''' <summary>
		''' Tints a clone of img1 toward FixedColor by Balance percent and makes the result opaque.
		''' Balance 0 returns img1 itself. With keepTransparentColor, pixels equal to
		''' transparentColor are copied unblended, and MakeTransparent then clears every pixel of
		''' that colour in the result.
		''' </summary>
		Function BlendImageToFixedColor(ByVal img1 As Bitmap, ByVal FixedColor As Color, ByVal transparentColor As Color, Optional ByVal Balance As Integer = 50, Optional keepTransparentColor As Boolean = False) As Bitmap
			Dim newcolor, diffcolor1, DiffColor2 As Color
			Dim R, G, B As Byte
			Dim imgWidth As Integer, imgHeight As Integer
			Dim retimage As Bitmap
			retimage = img1.Clone
			imgWidth = img1.Width
			imgHeight = img1.Height
			If (Balance = 0) Then Return img1
			For widthCounter = 0 To imgWidth - 1
				For heightCounter = 0 To imgHeight - 1
					diffcolor1 = img1.GetPixel(widthCounter, heightCounter)
					DiffColor2 = FixedColor

					R = CalcColorDiff(diffcolor1.R, DiffColor2.R, Balance)
					G = CalcColorDiff(diffcolor1.G, DiffColor2.G, Balance)
					B = CalcColorDiff(diffcolor1.B, DiffColor2.B, Balance)

					newcolor = Color.FromArgb(255, R, G, B)

					If (keepTransparentColor) And (diffcolor1 = transparentColor) Then
						retimage.SetPixel(widthCounter, heightCounter, transparentColor)
					Else
						retimage.SetPixel(widthCounter, heightCounter, newcolor)
					End If
				Next
			Next
			If keepTransparentColor Then
				retimage.MakeTransparent(transparentColor)
			End If
			Return retimage
		End Function

		''' <summary>
		''' Example: Number 250 with AddSubs 10 in the range 0 to 255 gives 240, because 260 is out
		''' of range. If both directions leave the range, Number comes back unchanged.
		''' </summary>
		Private Function AddOrSubstractToGivenRange(ByVal Number As Integer, ByVal AddSubs As Integer, ByVal MinRange As Integer, ByVal MaxRange As Integer) As Integer
			' Adds when the result stays in range, else subtracts when that stays in range.
			If Number + AddSubs <= MaxRange And Number + AddSubs >= MinRange Then
				Number = Number + AddSubs
			ElseIf Number - AddSubs >= MinRange And Number - AddSubs <= MaxRange Then
				Number = Number - AddSubs
			End If
			Return Number
		End Function

		''' <summary>
		''' Starts from the per-channel midpoint. A positive Diversity pushes R and B up and G down,
		''' and each falls back to the opposite direction at the 0 to 255 bounds. Example: midpoint
		''' (250,10,100) with Diversity 20 gives (230,30,120).
		''' </summary>
		Function GetAvgColor(ByVal Col1 As Color, ByVal Col2 As Color, Optional ByVal Diversity As Integer = 0) As Color
			Dim clrr As Integer = CalcColorDiff(Col1.R, Col2.R, 50)
			Dim clrg As Integer = CalcColorDiff(Col1.G, Col2.G, 50)
			Dim clrb As Integer = CalcColorDiff(Col1.B, Col2.B, 50)

			If Diversity > 0 Then
				clrr = AddOrSubstractToGivenRange(clrr, Diversity, 0, 255)
				clrg = AddOrSubstractToGivenRange(clrg, -Diversity, 0, 255)
				clrb = AddOrSubstractToGivenRange(clrb, Diversity, 0, 255)

			End If

			Return Color.FromArgb(255, clrr, clrg, clrb)

		End Function

		''' <summary>
		''' Runs synchronously on the calling thread in 100 steps with no delay, so its speed
		''' depends on the machine. DoEvents lets the label repaint between steps. For fade-in the
		''' weight runs from 99 down to 0, going from almost lblBackColor to lblForeColor; fade-out
		''' reverses this and ends at the back colour.
		''' </summary>
		Public Sub LabelFade(ByVal lbl As Label, ByVal lblForeColor As Color, ByVal lblBackColor As Color, Optional ByVal isFadeIn As Boolean = True)
			Dim clr As Color = New Color
			Dim endfade As Integer = 100
			If Not isFadeIn Then
				endfade = 0
			End If

			For Balance As Integer = 1 To 100
				clr = CalcColorDiffFull(lblForeColor, lblBackColor, Math.Abs(Balance - endfade))
				lbl.ForeColor = clr
				Application.DoEvents()

			Next
		End Sub


		''' <summary>
		''' Shows the form modelessly at startValue, then steps the opacity until it reaches
		''' EndValue or one second passes. The final assignment guarantees EndValue. isShowDialog
		''' only sets TopMost; the form is not shown modally.
		''' </summary>
		Public Sub formFade(frm As Form, Optional ByVal EndValue As Double = 1, Optional ByVal startValue As Double = 0,
					   Optional isShowDialog As Boolean = False, Optional isFadeIn As Boolean = True)

			frm.SuspendLayout()
			frm.Opacity = startValue
			frm.Show()
			frm.ResumeLayout()
			Dim myOpacity As Double = startValue

			Dim myValue As Double, secval As Double
			Dim mysw As New Stopwatch
			If isFadeIn Then
				' Each step is 0.001 smaller than the one before. Fading from 0 to 1 reaches 0.962
				' after 13 steps, and the 14th step overshoots and is clamped to 1.
				myValue = 0.08
				secval = 0.001
			Else
				myValue = -0.08
				secval = -0.001
			End If
			mysw.Start()
			While ((myOpacity < EndValue And isFadeIn) Or (myOpacity > EndValue And Not isFadeIn)) And mysw.ElapsedMilliseconds < 1000

				myOpacity += myValue
				If (myOpacity > EndValue And isFadeIn) Then myOpacity = EndValue
				If (myOpacity < EndValue And Not isFadeIn) Then myOpacity = EndValue
				frm.Opacity = myOpacity
				frm.Refresh()
				myValue = myValue - secval
			End While


			frm.Opacity = EndValue
			If isShowDialog Then
				frm.TopMost = True
			End If
			mysw.Stop()
			mysw = Nothing
		End Sub

		''' <summary>
		''' Fades in by calling formFade, from startValue up to EndPoint.
		''' </summary>
		Public Sub FormFadeIn(ByVal frm As Form, Optional ByVal EndPoint As Double = 1, Optional ByVal startValue As Double = 0,
					   Optional isShowDialog As Boolean = False)
			formFade(frm, EndPoint, startValue, isShowDialog, True)
		End Sub

		''' <summary>
		''' Fades out by calling formFade, from 1 down to 0 by default. The form is still shown
		''' first and is left open at the end opacity.
		''' </summary>
		Public Sub FormFadeOut(ByVal frm As Form, Optional ByVal EndPoint As Double = 0, Optional ByVal startValue As Double = 1,
					   Optional isShowDialog As Boolean = False)
			formFade(frm, EndPoint, startValue, isShowDialog, False)
		End Sub


#End Region


#Region "shadow"
		''' <summary>
		''' Replaces SourceImage through ByRef with a copy that is ShadowDistance pixels larger on
		''' each axis and has a shadow under it. The bitmap the caller passed in is not disposed
		''' here. On an exception the temporary objects are disposed, SourceImage is left as it was,
		''' and nothing is reported.
		''' </summary>
		<STAThread()>
		Public Sub DropShadow(ByRef SourceImage As Bitmap, ByVal ShadowColor As Color, ByVal BackgroundColor As Color,
				   Optional ByVal ShadowDirection As ShadowDirections = ShadowDirections.BOTTOM_RIGHT,
				   Optional ByVal ShadowOpacity As Integer = 190, Optional ByVal ShadowSoftness As Integer = 4,
				   Optional ByVal ShadowDistance As Integer = 5, Optional ByVal ShadowRoundedEdges As Boolean = True)
			Dim g As Graphics = Nothing
			Dim Result As Bitmap = Nothing
			Dim bmp As Bitmap = Nothing
			Dim bmpWidth As Integer, bmpHeight As Integer, ConstShadowDistance As Integer = 0
			Try
				If SourceImage Is Nothing Then Exit Sub
				'// limit values
				If ShadowOpacity < 0 Then ShadowOpacity = 0 Else If ShadowOpacity > 255 Then ShadowOpacity = 255
				If ShadowSoftness < 1 Then ShadowSoftness = 1 Else If ShadowSoftness > 30 Then ShadowSoftness = 30
				If ShadowDistance < 1 Then ShadowDistance = 1 Else If ShadowDistance > 50 Then ShadowDistance = 50
				If ShadowColor = Color.Transparent Then ShadowColor = Color.Black
				If BackgroundColor = Color.Transparent Then BackgroundColor = Color.White

				'// create shadow bmp first
				bmpWidth = SourceImage.Width / ShadowSoftness
				bmpHeight = SourceImage.Height / ShadowSoftness
				bmp = New Bitmap(bmpWidth, bmpHeight)
				g = Graphics.FromImage(bmp)
				g.Clear(Color.Transparent)
				g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
				g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
				' With rounded edges the fill starts at (1,1). This leaves a transparent row and
				' column at the top and left, which the stretch turns into a blurred border.
				ConstShadowDistance = If(ShadowRoundedEdges, 1, 0)
				g.FillRectangle(New SolidBrush(Color.FromArgb(ShadowOpacity, ShadowColor)), ConstShadowDistance,
								ConstShadowDistance, bmpWidth, bmpHeight)
				g.Dispose()

				'// create final pic
				bmpWidth = SourceImage.Width + ShadowDistance
				bmpHeight = SourceImage.Height + ShadowDistance
				Result = New Bitmap(bmpWidth, bmpHeight)
				g = Graphics.FromImage(Result)
				g.Clear(BackgroundColor)
				g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
				g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
				' The shadow is stretched over the whole result. The source drawn next covers all
				' of it except a ShadowDistance-wide strip on the right and bottom.
				g.DrawImage(bmp, New Rectangle(0, 0, bmpWidth, bmpHeight), 0, 0, bmp.Width, bmp.Height,
							GraphicsUnit.Pixel) 'draw shadow

				'// draw original pic
				Select Case ShadowDirection
					Case ShadowDirections.BOTTOM_RIGHT
						g.DrawImage(SourceImage, New Rectangle(0, 0, SourceImage.Width, SourceImage.Height), 0, 0,
									SourceImage.Width, SourceImage.Height, GraphicsUnit.Pixel)
					' The other directions mirror the background and shadow first, then draw the
					' source with an offset so the strip appears on the opposite side.
					' Rotate180FlipX is the same as a vertical flip, which moves the strip from
					' the bottom to the top.
					Case ShadowDirections.BOTTOM_LEFT
						g.Dispose()
						Result.RotateFlip(RotateFlipType.RotateNoneFlipX)
						g = Graphics.FromImage(Result)
						g.DrawImage(SourceImage, New Rectangle(ShadowDistance, 0, SourceImage.Width, SourceImage.Height), 0, 0,
									SourceImage.Width, SourceImage.Height, GraphicsUnit.Pixel)
					Case ShadowDirections.TOP_LEFT
						g.Dispose()
						Result.RotateFlip(RotateFlipType.Rotate180FlipNone)
						g = Graphics.FromImage(Result)
						g.DrawImage(SourceImage, New Rectangle(ShadowDistance, ShadowDistance, SourceImage.Width,
														   SourceImage.Height), 0, 0, SourceImage.Width, SourceImage.Height,
								GraphicsUnit.Pixel)
					Case ShadowDirections.TOP_RIGHT
						g.Dispose()
						Result.RotateFlip(RotateFlipType.Rotate180FlipX)
						g = Graphics.FromImage(Result)
						g.DrawImage(SourceImage, New Rectangle(0, ShadowDistance, SourceImage.Width, SourceImage.Height), 0, 0,
									SourceImage.Width, SourceImage.Height, GraphicsUnit.Pixel)
				End Select
				g.Dispose()
				g = Nothing
				bmp.Dispose()
				bmp = Nothing
				' The result is copied into a new bitmap so that Result can be disposed.
				SourceImage = New Bitmap(Result)
				Result.Dispose()
				Result = Nothing
			Catch ex As Exception
				If Not IsNothing(g) Then
					g.Dispose()
					g = Nothing
				End If
				If Not IsNothing(bmp) Then
					bmp.Dispose()
					bmp = Nothing
				End If
				If Not IsNothing(Result) Then
					Result.Dispose()
					Result = Nothing
				End If
			End Try
		End Sub

#End Region

#Region "moreonOPanels"

		''' <summary>
		''' Shows Form2 and moves between the forms. Fade-only mode crosses the opacities in 0.00005
		''' steps, with DoEvents each time, for about 20000 iterations. Form1 is neither hidden nor
		''' closed here.
		''' </summary>
		Public Sub SwapForms(ByVal Form1 As Form, ByVal Form2 As Form, ByVal SwapEffect As SwapEffectEnum,
							   Optional ByVal SwapDirection As SwapDirectionEnum = SwapDirectionEnum.ToTheLeft)

			Dim X As Integer
			Dim sw As New Stopwatch
			X = 0
			Form2.SuspendLayout()
			If SwapEffect = SwapEffectEnum.SwapEffectFadeOutFadeIn Or SwapEffect = SwapEffectEnum.SwapEffectFadeOutFadeInScrollOutScrollIn Then
				Form2.Opacity = 0
			End If

			Form2.Show()
			Form2.ResumeLayout()

			Dim myOpacity As Double

			' The combined mode also starts at full opacity and fades in 0.01 steps inside the
			' slide loop. The fade-only loop below runs only for SwapEffectFadeOutFadeIn.
			myOpacity = 1
			'perform effect
			If SwapEffect = SwapEffectEnum.SwapEffectFadeOutFadeIn Then
				myOpacity = 1
				Do
					Form1.Opacity = myOpacity
					Form2.Opacity = 1 - myOpacity
					Application.DoEvents()
					myOpacity -= 0.00005

				Loop While myOpacity >= 0
			End If

			If SwapEffect = SwapEffectEnum.SwapEffectFadeOutFadeInScrollOutScrollIn Or SwapEffect = SwapEffectEnum.SwapEffectScrollOutScrollIn Then
				Dim leftstep As Double, rightstep As Double
				Dim theform1originalleft As Integer = Form1.Left
				Dim theform1desiredleft As Integer = 0
				' Form1 leaves completely, past the left edge or to the right edge of the primary
				' working area. Form2 enters from the opposite side; for ToTheRight it starts at
				' minus Form1's width.
				If SwapDirection = SwapDirectionEnum.ToTheLeft Then
					theform1desiredleft = -Form1.Width
				ElseIf SwapDirection = SwapDirectionEnum.ToTheRight Then
					theform1desiredleft = Screen.PrimaryScreen.WorkingArea.Width
				End If
				Dim theform2originalleft As Integer = 0
				If SwapDirection = SwapDirectionEnum.ToTheLeft Then
					theform2originalleft = Screen.PrimaryScreen.WorkingArea.Width
				ElseIf SwapDirection = SwapDirectionEnum.ToTheRight Then
					theform2originalleft = -Form1.Width
				End If

				Dim theform2desiredleft As Integer = theform1originalleft
				' Both forms start with even steps of one hundredth of their distance. Example for
				' ToTheLeft: Form1 Left 300 and width 400, with a working width of 1920, gives a
				' Form1 step of 7 and a Form2 step of 16.2. For ToTheRight the steps are negative,
				' so subtracting them moves right.
				leftstep = (theform1originalleft - theform1desiredleft) / 100
				rightstep = (theform2originalleft - theform2desiredleft) / 100


				Dim curleftform1_double As Double = theform1originalleft
				Dim curleftform2_double As Double = theform2originalleft
				Form2.Left = curleftform2_double
				Form2.Show()

				Dim EffectInprogress = True

				While EffectInprogress = True

					Form1.Left = curleftform1_double
					Form2.Left = curleftform2_double

					curleftform2_double = curleftform2_double - rightstep
					curleftform1_double = curleftform1_double - leftstep
					' Within 160 pixels of its target, Form2's step shrinks by 1.08 each iteration
					' to ease in. A floor of one pixel per step, signed by direction, makes sure
					' it still arrives.
					If Math.Abs(curleftform2_double - theform2desiredleft) < 160 Then
						rightstep = rightstep / 1.08
						If Math.Abs(rightstep) < 1 Then
							If SwapDirection = SwapDirectionEnum.ToTheLeft Then
								rightstep = 1
							Else
								rightstep = -1
							End If
						End If
					End If

					If SwapEffect = SwapEffectEnum.SwapEffectFadeOutFadeInScrollOutScrollIn Then
						myOpacity = myOpacity - 0.01
						If myOpacity < 0 Then myOpacity = 0
						Form1.Opacity = myOpacity
						Form2.Opacity = 1 - myOpacity

					End If

					' DoEvents runs only on every fifth iteration. The 2 ms sleep paces the pure
					' slide; in the combined mode the opacity changes pace it instead.
					X = X + 1
					If X Mod 5 = 0 Then
						Application.DoEvents()
					End If

					If SwapEffect = SwapEffectEnum.SwapEffectScrollOutScrollIn Then
						Threading.Thread.Sleep(2)
					End If

					' The loop ends once Form2's position passes its target in the direction of
					' travel.
					If curleftform2_double < theform2desiredleft And SwapDirection = SwapDirectionEnum.ToTheLeft Then EffectInprogress = False
					If curleftform2_double > theform2desiredleft And SwapDirection = SwapDirectionEnum.ToTheRight Then EffectInprogress = False
				End While

			End If

		End Sub
#End Region

#Region "images"
		''' <summary>
		''' The arrays passed in have upper bound BlockSize, so UBound - 1 limits the loops to the
		''' BlockSize x BlockSize block. For BlockSize 3, 9 cells are averaged. At the right and
		''' bottom edges, cells not refilled keep colours from the previous block and are still
		''' counted. The result is opaque.
		''' </summary>
		Private Function GetAvgColorForMatrix(ByVal colorMatrix(,) As Color) As Color
			Dim avgR As Integer = 0
			Dim avgG As Integer = 0
			Dim avgB As Integer = 0
			Dim colorsCount As Integer
			Dim colornumber As Byte
			Dim x As Integer, y As Integer
			Dim retcolor As Color

			colorsCount = UBound(colorMatrix, 1) * UBound(colorMatrix, 2)

			For x = 0 To UBound(colorMatrix, 1) - 1
				For y = 0 To UBound(colorMatrix, 2) - 1
					avgR = avgR + colorMatrix(x, y).R
					avgG = avgG + colorMatrix(x, y).G
					avgB = avgB + colorMatrix(x, y).B
				Next
			Next
			retcolor = New Color

			colornumber = avgR / colorsCount
			Dim avgG_ As Byte = avgG / colorsCount
			Dim avgB_ As Byte = avgB / colorsCount
			Return (Color.FromArgb(255, colornumber, avgG_, avgB_))

		End Function
		''' <summary>
		''' newcolorMatrix refers to the same array, so the block is overwritten in place. This
		''' works because the centre colour is read before the loop and each cell is read just
		''' before it is written. Each cell moves toward the centre colour with weight 100 /
		''' (Manhattan distance + 1): 100 at the centre, then 50, 33 and 25.
		''' </summary>
		Private Function BlurColorMatrix(ByVal colorMatrix(,) As Color) As Color(,)
			Dim newcolorMatrix = colorMatrix
			Dim maxwidtcolormatix, maxheightcolormatrix As Integer
			Dim X As Integer, y As Integer
			Dim centerpoint As Point
			Dim curcolordiff As Integer = 50
			Dim maxcolor As Color

			maxwidtcolormatix = UBound(colorMatrix, 1) - 1
			maxheightcolormatrix = UBound(colorMatrix, 2) - 1
			centerpoint = New Point(maxwidtcolormatix / 2, maxheightcolormatrix / 2)
			maxcolor = colorMatrix(centerpoint.X, centerpoint.Y)

			For X = 0 To maxwidtcolormatix
				For y = 0 To maxheightcolormatrix
					curcolordiff = Math.Abs(centerpoint.X - X) +
						Math.Abs(centerpoint.Y - y)

					curcolordiff = 100 / (curcolordiff + 1)
					newcolorMatrix(X, y) = CalcColorDiffFull(colorMatrix(X, y), maxcolor, curcolordiff)
				Next
			Next

			Return newcolorMatrix
		End Function

		''' <summary>
		''' Replaces each BlockSize square of a clone with its average colour, clipping the last row
		''' and column of blocks at the image edge.
		''' </summary>
		Function PixelateImage(ByVal img1 As Bitmap, Optional ByVal BlockSize As Integer = 3) As Bitmap
			Dim x As Integer, y As Integer, blocksx As Integer, blocksy As Integer
			Dim avgcolor As Color
			' The upper bound is BlockSize, so each dimension has BlockSize + 1 slots. The array
			' is reused for every block.
			Dim colorBlock(BlockSize, BlockSize) As Color  'array containing our colors
			Dim retbitmap As Bitmap = CType(img1.Clone, Bitmap)  'our returned bitmap
			For blocksy = 0 To img1.Height - 1 Step BlockSize
				For blocksx = 0 To img1.Width - 1 Step BlockSize
					For x = 0 To BlockSize - 1
						For y = 0 To BlockSize - 1
							If (blocksx + x < img1.Width) And (blocksy + y < img1.Height) Then
								colorBlock(x, y) = img1.GetPixel(blocksx + x, blocksy + y)
							End If
						Next
					Next
					avgcolor = GetAvgColorForMatrix(colorBlock)
					For x = 0 To BlockSize - 1
						For y = 0 To BlockSize - 1
							If (blocksx + x < img1.Width) And (blocksy + y < img1.Height) Then
								retbitmap.SetPixel(blocksx + x, blocksy + y, avgcolor)
							End If
						Next
					Next

				Next
			Next
			Return retbitmap
		End Function

		''' <summary>
		''' Same block walk as PixelateImage, but each block is pulled toward its own centre pixel
		''' by BlurColorMatrix. The result is block-local, with no mixing across block borders.
		''' </summary>
		Function BlurImage(ByVal img1 As Bitmap, Optional ByVal BlockSize As Integer = 3) As Bitmap
			Dim x As Integer, y As Integer, blocksx As Integer, blocksy As Integer
			Dim blurredcolorsMatrix(,) As Color
			Dim colorBlock(BlockSize, BlockSize) As Color  'array containing our colors
			Dim retbitmap As Bitmap = CType(img1.Clone, Bitmap)  'our returned bitmap
			For blocksy = 0 To img1.Height - 1 Step BlockSize
				For blocksx = 0 To img1.Width - 1 Step BlockSize
					For x = 0 To BlockSize - 1
						For y = 0 To BlockSize - 1
							If (blocksx + x < img1.Width) And (blocksy + y < img1.Height) Then
								colorBlock(x, y) = img1.GetPixel(blocksx + x, blocksy + y)
							End If
						Next
					Next
					blurredcolorsMatrix = BlurColorMatrix(colorBlock)
					For x = 0 To BlockSize - 1
						For y = 0 To BlockSize - 1
							If (blocksx + x < img1.Width) And (blocksy + y < img1.Height) Then
								retbitmap.SetPixel(blocksx + x, blocksy + y, blurredcolorsMatrix(x, y))
							End If
						Next
					Next

				Next
			Next
			Return (retbitmap)
		End Function

		''' <summary>
		''' The sums are Long so large images cannot overflow them. The result is an opaque colour
		''' of the per-channel means, rounded when stored back into Long.
		''' </summary>
		Function GetImageAvgColor(ByVal img1 As Bitmap) As Color
			Dim avgcolorRed As Long = 0, avgcolorGreen As Long = 0, avgcolorBlue As Long = 0

			Dim retcolor As Color = Color.Black
			Dim x As Integer, y As Integer

			Dim pixelsNumber As Long = img1.Width * img1.Height

			For y = 0 To img1.Height - 1 Step 1
				For x = 0 To img1.Width - 1 Step 1
					avgcolorRed += img1.GetPixel(x, y).R
					avgcolorGreen += img1.GetPixel(x, y).G
					avgcolorBlue += img1.GetPixel(x, y).B
				Next
			Next
			avgcolorRed = avgcolorRed / pixelsNumber
			avgcolorGreen = avgcolorGreen / pixelsNumber
			avgcolorBlue = avgcolorBlue / pixelsNumber

			retcolor = Color.FromArgb(255, avgcolorRed, avgcolorGreen, avgcolorBlue)
			Return retcolor

		End Function

		''' <summary>
		''' XOR with 255 inverts each colour channel, the same as 255 - c, and forces alpha to 255
		''' in img1 itself. With gridStep above 1, only every gridStep-th column of every
		''' gridStep-th row changes.
		''' </summary>
		Public Function XorImage(ByVal img1 As Bitmap, Optional ByVal gridStep As Int16 = 1) As Bitmap
			Dim currentPixelColor As Color
			Dim newRedValue As Byte, newGreenValue As Byte, newBlueValue As Byte
			For y = 0 To img1.Height - 1 Step gridStep
				For x = 0 To img1.Width - 1 Step gridStep
					currentPixelColor = img1.GetPixel(x, y)
					newRedValue = currentPixelColor.R Xor 255
					newGreenValue = currentPixelColor.G Xor 255
					newBlueValue = currentPixelColor.B Xor 255
					img1.SetPixel(x, y, Color.FromArgb(255, newRedValue, newGreenValue, newBlueValue))
				Next
			Next
			Return img1
		End Function

		''' <summary>
		''' Works on bytes locked through BitmapBytesRGB24 and returns the img1 object it was given.
		''' Each pixel is addressed as three bytes, and 255 - b inverts a byte.
		''' </summary>
		Public Function XorImageDirect(ByVal img1 As Bitmap, Optional ByVal gridStep As Int16 = 1) As Bitmap
			Dim bytearray As New BitmapBytesRGB24(img1)
			Dim helpCounter As Long = 0
			bytearray.LockBitmap()
			' Rows are padded, so each row starts at a multiple of the stride.
			Dim iStride As Integer = bytearray.ImageBytes.Length \ img1.Height
			For y = 0 To img1.Height - 1 Step gridStep
				For x = 0 To img1.Width - 1 Step gridStep
					For i = 0 To 2 'do it 3 times for RGB components
						helpCounter = y * iStride + x * 3 + i
						bytearray.ImageBytes(helpCounter) = 255 - bytearray.ImageBytes(helpCounter)
					Next
				Next
			Next
			bytearray.UnlockBitmap()
			Return img1
		End Function

		''' <summary>
		''' Copies whatever the screen shows in the form's bounds, including windows on top of it,
		''' so the form must be visible and uncovered to capture its own pixels.
		''' </summary>
		Public Function FormIntoBitmap(ByVal theForm As Form) As Bitmap
			'First create a bitmap to paint on. 
			Dim theBitmap As New Bitmap(theForm.Width, theForm.Height)
			'Create the Graphics for the bitmap. 
			Dim theGraphics As Graphics = Graphics.FromImage(theBitmap)
			'Paint the image.
			theGraphics.CopyFromScreen(theForm.Location, New Point(0, 0), theForm.Size)
			Return theBitmap
		End Function

		''' <summary>
		''' Averages all four channels over a Size box centred on the pixel, read from a clone of
		''' theimage. CInt(5 / 2) rounds 2.5 to 2, so a 5x5 size spans -2 to +2. Only coordinates
		''' strictly above 0 and below the image size are sampled.
		''' </summary>
		Private Function Average(ByVal Size As Size, ByVal imageSize As SizeF, ByVal PixelX As Integer, ByVal Pixely As Integer, ByVal theimage As Bitmap) As Color
			Dim myarraylist As New ArrayList
			Dim imageclone As Bitmap = CType(theimage.Clone, Bitmap)
			For x As Integer = PixelX - CInt(Size.Width / 2) To PixelX + CInt(Size.Width / 2)
				For y As Integer = Pixely - CInt(Size.Height / 2) To Pixely + CInt(Size.Height / 2)
					If x > 0 And x < imageSize.Width And (y > 0 And y < imageSize.Height) Then
						myarraylist.Add(imageclone.GetPixel(x, y))

					End If
				Next
			Next

			Dim newALpha As Integer = 0
			Dim newRed As Integer = 0
			Dim newGreen As Integer = 0
			Dim newBlue As Integer = 0
			Dim clr As Color

			For Each clr In myarraylist
				newALpha += clr.A
				newRed += clr.R
				newGreen += clr.G
				newBlue += clr.B
			Next

			Return Color.FromArgb(newALpha / myarraylist.Count, newRed / myarraylist.Count, newGreen / myarraylist.Count, newBlue / myarraylist.Count)

		End Function


		''' <summary>
		''' Each average is read from the original theimage, so pixels already written do not feed
		''' later averages. alphaEdgesOnly limits the work to pixels whose alpha is below 255.
		''' PhysicalDimension gives a bitmap's pixel size here.
		''' </summary>
		Private Function gausianBlur(ByVal alphaEdgesOnly As Boolean, ByVal blurSize As Size, ByVal theimage As Bitmap) As Bitmap
			Dim img As Bitmap = CType(theimage.Clone, Bitmap)
			Dim __x As Integer, __y As Integer
			For __y = 0 To img.Height - 1
				For __x = 0 To img.Width - 1
					If Not alphaEdgesOnly Then
						'Do the full image
						img.SetPixel(__x, __y, Average(blurSize, img.PhysicalDimension, __x, __y, theimage))
					Else
						'Do only transparent edges of the image
						If img.GetPixel(__x, __y).A <> 255 Then _
						   img.SetPixel(__x, __y, Average(blurSize, img.PhysicalDimension, __x, __y, theimage))

					End If
					' Runs on every pixel so the UI keeps responding during this slow per-pixel
					' pass.
					Application.DoEvents()
				Next __x
			Next __y
			Return CType(img.Clone, Bitmap)

		End Function

		''' <summary>
		''' Overlays the form with a PictureBox holding a 5x5-averaged screen capture of it. The
		''' overlay stays until other code removes it.
		''' </summary>
		Public Sub BlurForm(ByVal TheForm As Form, Optional ByVal IsRegularForm As Boolean = True)

			Dim formbitmap As Bitmap = FormIntoBitmap(TheForm)
			Dim blurredimage As Bitmap = gausianBlur(False, New Size(5, 5), formbitmap)

			Dim mypanel As New PictureBox
			mypanel.Image = blurredimage

			' The capture starts at the window's outer corner, but controls are placed in client
			' coordinates. The box is shifted left by the frame border and up by the caption plus
			' border so the image lines up.
			If IsRegularForm Then
				mypanel.Location = New Point(0 - SystemInformation.FrameBorderSize.Width,
							  0 - (SystemInformation.CaptionHeight +
								  SystemInformation.FrameBorderSize.Height))
			Else
				mypanel.Location = New Point(0, 0)
			End If
			mypanel.Size = New Size(TheForm.Size)
			TheForm.Controls.Add(mypanel)
			mypanel.Visible = True
			mypanel.BringToFront()

		End Sub

#End Region

#Region "ctor"
		''' <summary>
		''' Leaves WR as Nothing, so errors caught in this class are not reported.
		''' </summary>
		Public Sub New()

		End Sub

		''' <summary>
		''' Stores the wrapper that ReportError forwards caught exceptions to.
		''' </summary>
		Public Sub New(ByVal LoggerWrapperClass As UCRepositoryWrapper.GalteZa.Common.DLProjectWrapper)
			Me.WR = LoggerWrapperClass
		End Sub
#End Region

	End Class

End Namespace
