' Stand-in for Managed DirectX's TextureLoader (Direct3DX): converts and writes textures on the CPU.
' Block compression is handed to BCnEncoder.Net: DXT1 is BC1, DXT2 and DXT3 are BC2, DXT4 and
' DXT5 are BC3.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports BCnEncoder.Shared
Imports CommunityToolkit.HighPerformance

Public NotInheritable Class TextureLoader

    ''' <summary>
    ''' Reads the image in stream and converts its width × height pixels to format.
    ''' </summary>
    Public Shared Function FromStream(ByVal device As Device, ByVal stream As Stream, ByVal width As Integer, ByVal height As Integer, ByVal mipLevels As Integer, ByVal usage As Usage, ByVal format As Format, ByVal pool As Pool, ByVal filter As Filter, ByVal mipFilter As Filter, ByVal colorKey As Integer) As Texture
        Dim bgra() As Byte = New Byte(width * height * 4 - 1) {}
        Using img As New Bitmap(stream), argb As Bitmap = img.Clone(New Rectangle(0, 0, width, height), PixelFormat.Format32bppArgb)
            Dim bits As BitmapData = argb.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            For y As Integer = 0 To height - 1
                Marshal.Copy(bits.Scan0 + y * bits.Stride, bgra, y * width * 4, width * 4)
            Next
            argb.UnlockBits(bits)
        End Using

        Dim tex As New Texture With {.Width = width, .Height = height, .Format = format}
        Select Case format
            Case Format.A8R8G8B8
                tex.Data = bgra
            Case Format.R8G8B8
                tex.Data = New Byte(width * height * 3 - 1) {}
                For i As Integer = 0 To width * height - 1
                    Array.Copy(bgra, i * 4, tex.Data, i * 3, 3)
                Next
            Case Else
                Dim pixels(width * height - 1) As ColorRgba32
                For i As Integer = 0 To pixels.Length - 1
                    pixels(i) = New ColorRgba32(bgra(i * 4 + 2), bgra(i * 4 + 1), bgra(i * 4), bgra(i * 4 + 3))
                Next
                Dim encoder As New BCnEncoder.Encoder.BcEncoder(Compression(format))
                tex.Data = encoder.EncodeToRawBytes(New ReadOnlyMemory2D(Of ColorRgba32)(pixels, height, width), 0, width, height)
        End Select
        Return tex
    End Function

    Private Shared Function Compression(ByVal format As Format) As CompressionFormat
        Select Case format
            Case Format.Dxt1
                Return CompressionFormat.Bc1
            Case Format.Dxt2, Format.Dxt3
                Return CompressionFormat.Bc2
            Case Else
                Return CompressionFormat.Bc3
        End Select
    End Function

    ''' <summary>
    ''' Writes through a stream, so that MONO_IOMAP can map a path joined with a backslash.
    ''' </summary>
    Public Shared Sub Save(ByVal destFile As String, ByVal destFormat As ImageFileFormat, ByVal srcTexture As Texture)
        Using fs As New FileStream(destFile, FileMode.Create)
            If destFormat = ImageFileFormat.Dds Then
                WriteDds(fs, srcTexture)
                Exit Sub
            End If
            Dim bpp As Integer = If(srcTexture.Format = Format.R8G8B8, 3, 4)
            Using bmp As New Bitmap(srcTexture.Width, srcTexture.Height, If(bpp = 3, PixelFormat.Format24bppRgb, PixelFormat.Format32bppArgb))
                Dim bits As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.WriteOnly, bmp.PixelFormat)
                For y As Integer = 0 To bmp.Height - 1
                    Marshal.Copy(srcTexture.Data, y * bmp.Width * bpp, bits.Scan0 + y * bits.Stride, bmp.Width * bpp)
                Next
                bmp.UnlockBits(bits)
                bmp.Save(fs, If(destFormat = ImageFileFormat.Jpg, ImageFormat.Jpeg, ImageFormat.Bmp))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A DDS file: "DDS ", the 124-byte header with its 32-byte pixel format, then the data.
    ''' </summary>
    Private Shared Sub WriteDds(ByVal stream As Stream, ByVal tex As Texture)
        Dim compressed As Boolean = tex.Format <> Format.R8G8B8 And tex.Format <> Format.A8R8G8B8
        Dim bitCount As Integer = If(tex.Format = Format.R8G8B8, 24, 32)
        Dim w As New BinaryWriter(stream)
        w.Write(&H20534444) ' "DDS "
        w.Write(124)
        ' CAPS, HEIGHT, WIDTH, PIXELFORMAT, and LINEARSIZE or PITCH.
        w.Write(&H1007 Or If(compressed, &H80000, &H8))
        w.Write(tex.Height)
        w.Write(tex.Width)
        w.Write(If(compressed, tex.Data.Length, tex.Width * bitCount \ 8))
        w.Write(New Byte(4 * 13 - 1) {}) ' depth, mip count, reserved
        w.Write(32)
        If compressed Then
            w.Write(&H4) ' FOURCC
            w.Write(CInt(tex.Format))
            w.Write(New Byte(4 * 5 - 1) {})
        Else
            w.Write(If(bitCount = 32, &H41, &H40)) ' RGB, with ALPHAPIXELS at 32 bits
            w.Write(0)
            w.Write(bitCount)
            w.Write(&HFF0000)
            w.Write(&HFF00)
            w.Write(&HFF)
            w.Write(If(bitCount = 32, &HFF000000, 0))
        End If
        w.Write(&H1000) ' TEXTURE
        w.Write(New Byte(4 * 4 - 1) {})
        w.Write(tex.Data)
        w.Flush()
    End Sub
End Class
