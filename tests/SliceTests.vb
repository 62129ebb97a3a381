Imports System.IO
Imports BCnEncoder.Decoder
Imports BCnEncoder.Shared

Public Class SliceTests

    ''' <summary>
    ''' The pixel at the middle of a 512×512 tile, read from a Bitmap or Jpeg file or a DDS file.
    ''' </summary>
    Private Shared Function TileCenter(ByVal file As String, ByVal fourCC As String) As Color
        ' Bitmap and Jpeg tiles are read through Bitmap, which also checks their 512 × 512 size.
        If Not file.EndsWith(".dds") Then
            Using bmp As New Bitmap(file)
                Assert.Equal(New Size(512, 512), bmp.Size)
                Return bmp.GetPixel(256, 256)
            End Using
        End If
        Dim dds() As Byte = IO.File.ReadAllBytes(file)
        Assert.Equal("DDS ", Text.Encoding.ASCII.GetString(dds, 0, 4))
        Assert.Equal(512, BitConverter.ToInt32(dds, 12))
        Assert.Equal(512, BitConverter.ToInt32(dds, 16))
        ' The pixel data follows the 4-byte magic and the 124-byte header, so it starts 128 bytes
        ' in.
        Dim data() As Byte = dds.Skip(128).ToArray()
        ' This is pixel 256, 256 in row-major order: 256 × 512 + 256 = 131328.
        Dim i As Integer = 256 * 512 + 256
        If fourCC Is Nothing Then
            ' Offset 88 holds the pixel format's RGB bit count, and uncompressed pixels are stored
            ' as B, G, R, A.
            Assert.Equal(32, BitConverter.ToInt32(dds, 88))
            Return Color.FromArgb(data(i * 4 + 3), data(i * 4 + 2), data(i * 4 + 1), data(i * 4))
        End If
        Assert.Equal(fourCC, Text.Encoding.ASCII.GetString(dds, 84, 4))
        ' The block data is decoded whole to 512 × 512 pixels, and pixel i is taken from the
        ' result.
        Dim c As ColorRgba32 = New BcDecoder().DecodeRaw(data, 512, 512, CompressionFormat.Bc1)(i)
        Return Color.FromArgb(c.a, c.r, c.g, c.b)
    End Function

    <Theory>
    <InlineData("Jpeg", ".jpg", Nothing)>
    <InlineData("A8R8G8B8", ".dds", Nothing)>
    <InlineData("DXT1", ".dds", "DXT1")>
    Sub SliceWritesATileForEachCell(ByVal format As String, ByVal ext As String, ByVal fourCC As String)
        ' The selection is the whole image, and each of its 4 × 4 cells becomes one tile.
        Dim file As String = NewImage(1024, 1024)
        Dim form As Slice.frmMain = Open(file)
        ' Each of the 4 × 4 cells of the 1024 image is 256 pixels wide, yet every tile is checked
        ' at 512 × 512.
        form.rdo4x4.PerformClick()
        form.cboFormat.SelectedItem = format
        ' Answer is armed before slicing, so the modal dialog that follows gets its OK clicked.
        Answer(Sub(dlg) Button(dlg, "OK").PerformClick())
        form.cmdSlice.PerformClick()
        form.Close()

        Dim folder As String = Path.GetDirectoryName(file)
        ' The folder holds the source image plus 16 tiles.
        Assert.Equal(17, Directory.GetFiles(folder).Length)
        For y As Integer = 0 To 3
            For x As Integer = 0 To 3
                Dim c As Color = TileCenter(Path.Combine(folder, "tx0" & x & "x0" & y & ext), fourCC)
                Dim want As Color = CellColor(x, y)
                ' A summed channel error of up to 24 allows for JPEG and DXT1 losses.
                Assert.InRange(Math.Abs(CInt(c.R) - want.R) + Math.Abs(CInt(c.G) - want.G) + Math.Abs(CInt(c.B) - want.B), 0, 24)
                Assert.Equal(255, CInt(c.A))
            Next
        Next
    End Sub
End Class
