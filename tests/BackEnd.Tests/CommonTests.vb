Imports System.Drawing
Imports System.Drawing.Imaging
Imports UCRepositoryWrapper.GalteZa.Common
Imports UCRepositoryWrapper.GalteZa.Effects

''' <summary>
''' The core library's shared helpers: text import into a table, the registry and the image
''' effects behind the icon badges.
''' </summary>
Public Class CommonTests

    ''' <summary>
    ''' By default a fresh instance with headersIncluded False is used, so the first line is read as
    ''' data. A test that passes its own instance can check the state left after an earlier import.
    ''' </summary>
    Private Function Import(sText As String, Optional cf As DLCommonFunctions = Nothing) As DataTable
        If cf Is Nothing Then cf = New DLCommonFunctions With {.headersIncluded = False}
        Return cf.stringToDataTable(sText)
    End Function

    <Fact>
    Public Sub stringToDataTable_OneTabSeparatedLine_IsOneRowOfFields()
        Dim dt = Import("a" & vbTab & "b" & vbTab & "c")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal({"a", "b", "c"}, dt.Rows(0).ItemArray.Select(Function(o) CStr(o)).ToArray)
    End Sub

    <Fact>
    Public Sub stringToDataTable_ATypeThatDoesNotFitTheColumn_TurnsItIntoTextAndKeepsEveryRow()
        ' Column 0 holds true, false, x and column 1 holds 1, 2, 2020-01-02. The last row fits
        ' neither a boolean nor a number, so each column has to end as String, and earlier values
        ' are kept as their text.
        Dim dt = Import(String.Join(vbCrLf, {"true" & vbTab & "1", "false" & vbTab & "2", "x" & vbTab & "2020-01-02"}))
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal(GetType(String), dt.Columns(0).DataType)
        Assert.Equal("false", CStr(dt.Rows(1)(0)))
        Assert.Equal(GetType(String), dt.Columns(1).DataType)
        Assert.Equal("1", CStr(dt.Rows(0)(1)))
    End Sub

    <Fact>
    Public Sub stringToDataTable_DuplicateHeaders_ReadWithoutHeaders_AndTheNextImportStillHasThem()
        Dim cf As New DLCommonFunctions With {.headersIncluded = True}
        ' Two columns both named a cannot serve as headers, so both lines are expected to come
        ' back as data rows.
        Assert.Equal(2, Import("a" & vbTab & "a" & vbCrLf & "1" & vbTab & "2", cf).Rows.Count)

        ' The same instance is reused, so headersIncluded must still be True after that fallback:
        ' h1 and h2 become column names and one row remains.
        Dim dt = Import("h1" & vbTab & "h2" & vbCrLf & "1" & vbTab & "2", cf)
        Assert.Equal({"h1", "h2"}, (From c As DataColumn In dt.Columns Select c.ColumnName).ToArray)
        Assert.Equal(1, dt.Rows.Count)
    End Sub

    <Fact>
    Public Sub DLRegistry_GetListOfChildren_OfAKeyNotWrittenYet_IsEmpty()
        Dim reg As New UCRepositoryWrapper.GalteZa.DLRegistry
        ' A random application name points the registry at a key nothing has written, so the child
        ' list must come back empty.
        reg.GenerateRandomAppName()
        Assert.Empty(reg.GetListOfChildren())
    End Sub

    Private Function Pixels(bmp As Bitmap) As Integer()
        ' ARGB values in row-major order, so two bitmaps compare element by element with
        ' Assert.Equal.
        Return (From y In Enumerable.Range(0, bmp.Height) From x In Enumerable.Range(0, bmp.Width) Select bmp.GetPixel(x, y).ToArgb).ToArray
    End Function

    Private Function Sample(format As PixelFormat) As Bitmap
        ' Each row varies a different channel across x, so every pixel differs from its neighbours
        ' in both pixel formats.
        Dim bmp As New Bitmap(5, 2, format)
        For x = 0 To 4
            bmp.SetPixel(x, 0, Color.FromArgb(255, 10 * x, 100, 200))
            bmp.SetPixel(x, 1, Color.FromArgb(255, 200, 50, 10 * x))
        Next
        Return bmp
    End Function

    <Theory>
    <InlineData(PixelFormat.Format32bppArgb)>
    <InlineData(PixelFormat.Format24bppRgb)>
    Public Sub FastImageEffects_GiveThePixelByPixelResult(format As PixelFormat)
        Dim fx As New DLEffects
        ' Each effect gets its own fresh Sample, so neither result can depend on what the other
        ' call did to its input.
        Assert.Equal(Pixels(fx.ImageChangeBrightness(Sample(format), 50)), Pixels(fx.ImageChangeBrightnessFast(Sample(format), 50)))

        Dim other As New Bitmap(5, 2, format)
        ' An opaque black image is the second input to both blend variants.
        Using g = Graphics.FromImage(other) : g.Clear(Color.FromArgb(255, 0, 0, 0)) : End Using
        Assert.Equal(Pixels(fx.BlendImage(Sample(format), other, 40)), Pixels(fx.BlendImageFast(Sample(format), other, 40)))

        Assert.Equal(Pixels(fx.XorImage(Sample(format))), Pixels(fx.XorImageDirect(Sample(format))))
    End Sub

    <Fact>
    Public Sub GetAvgColor_WithDiversity_StaysInRange_AndBlendToFixedColor_KeepsTheTransparentColour()
        Dim fx As New DLEffects
        ' Black averaged with black at diversity 10 is expected to give 10, 10, 10 with full
        ' alpha.
        Assert.Equal(Color.FromArgb(255, 10, 10, 10).ToArgb, fx.GetAvgColor(Color.Black, Color.Black, 10).ToArgb)

        Dim bmp As New Bitmap(2, 2, PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(bmp) : g.Clear(Color.White) : End Using
        Dim magenta = Color.FromArgb(255, 255, 0, 255)
        bmp.SetPixel(1, 0, magenta)
        ' Magenta is passed as the transparent colour, so the magenta pixel at (1,0) must end with
        ' alpha 0 while the white pixel at (0,1) stays opaque.
        Dim res = fx.BlendImageToFixedColor(bmp, Color.Black, magenta, 50, True)
        Assert.Equal(0, res.GetPixel(1, 0).A)
        Assert.Equal(255, res.GetPixel(0, 1).A)
    End Sub

End Class
