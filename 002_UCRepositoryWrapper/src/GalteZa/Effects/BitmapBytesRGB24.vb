Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace GalteZa.Effects

    ''' <summary>
    ''' The pixels of a bitmap as a byte array of 24-bit RGB (B, G, R per pixel, rows padded to the
    ''' stride). LockBitmap copies the pixels in, UnlockBitmap writes ImageBytes back.
    ''' </summary>
    Public Class BitmapBytesRGB24

        Public ImageBytes() As Byte

        Private _Bitmap As Bitmap
        Private _BitmapData As BitmapData

        Public Sub New(ByVal bm As Bitmap)
            _Bitmap = bm
        End Sub

        Public Sub LockBitmap()
            _BitmapData = _Bitmap.LockBits(New Rectangle(0, 0, _Bitmap.Width, _Bitmap.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
            ReDim ImageBytes(_BitmapData.Stride * _BitmapData.Height - 1)
            Marshal.Copy(_BitmapData.Scan0, ImageBytes, 0, ImageBytes.Length)
        End Sub

        Public Sub UnlockBitmap()
            Marshal.Copy(ImageBytes, 0, _BitmapData.Scan0, ImageBytes.Length)
            _Bitmap.UnlockBits(_BitmapData)
            _BitmapData = Nothing
        End Sub

    End Class

End Namespace
