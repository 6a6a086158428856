Imports System.Drawing.Imaging
Imports System.Drawing.Text

''' <summary>
''' Draws single glyphs of the Segoe MDL2 Assets font as images and icons. Where the font is
''' missing the system falls back to another font and the glyph may come out blank; nothing throws.
''' </summary>
Public Module IconHelper

    ''' <summary>
    ''' Returns a new transparent size×size bitmap with the glyph centred in the colour, about
    ''' scale×size high. Every call returns a new image, so callers dispose the old one.
    ''' </summary>
    Public Function Create(glyph As Char, size As Integer, color As Color, scale As Single) As Image
        Dim bmp As New Bitmap(size, size, PixelFormat.Format32bppArgb)
        Try
            Using g = Graphics.FromImage(bmp),
                  f As New Font("Segoe MDL2 Assets", size * scale, FontStyle.Regular, GraphicsUnit.Pixel),
                  br As New SolidBrush(color),
                  sf As New StringFormat()
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
                g.DrawString(glyph, f, br, New RectangleF(0, 0, size, size), sf)
            End Using
        Catch
            ' Χωρίς τη γραμματοσειρά μένει διάφανη εικόνα
        End Try
        Return bmp
    End Function

    ''' <summary>
    ''' Returns an .ico stream at position 0 with one 32-bit BMP/DIB frame per size (no PNG frames,
    ''' which Mono's Icon(Stream) rejects). For {16, 32, 48} the directory lists three frames.
    ''' </summary>
    Public Function CreateMultiIcon(glyph As Char, sizes As Integer(), color As Color, scale As Single) As Stream
        Dim frames As New List(Of Byte())
        For Each s In sizes
            Using bmp = CType(Create(glyph, s, color, scale), Bitmap)
                frames.Add(DibFrame(bmp))
            End Using
        Next

        Dim ms As New MemoryStream()
        Using w As New BinaryWriter(ms, Text.Encoding.ASCII, True)
            ' ICONDIR: reserved, type 1 = icon, frame count
            w.Write(CShort(0)) : w.Write(CShort(1)) : w.Write(CShort(sizes.Length))
            Dim offset = 6 + 16 * sizes.Length
            For i = 0 To sizes.Length - 1
                ' ICONDIRENTRY: 256 is written as 0
                w.Write(CByte(sizes(i) And &HFF)) : w.Write(CByte(sizes(i) And &HFF))
                w.Write(CByte(0)) : w.Write(CByte(0))
                w.Write(CShort(1)) : w.Write(CShort(32))
                w.Write(frames(i).Length) : w.Write(offset)
                offset += frames(i).Length
            Next
            For Each fr In frames
                w.Write(fr)
            Next
        End Using
        ms.Position = 0
        Return ms
    End Function

    ''' <summary>
    ''' One icon frame: BITMAPINFOHEADER (height doubled for the mask), the BGRA rows bottom-up,
    ''' then an all-zero AND mask padded to 32 bits per row; transparency comes from the alpha.
    ''' </summary>
    Private Function DibFrame(bmp As Bitmap) As Byte()
        Dim w = bmp.Width, h = bmp.Height
        Dim maskRow = ((w + 31) \ 32) * 4
        Dim pixels(w * h * 4 - 1) As Byte
        Dim data = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Try
            For y = 0 To h - 1
                Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, pixels, (h - 1 - y) * w * 4, w * 4)
            Next
        Finally
            bmp.UnlockBits(data)
        End Try

        Using ms As New MemoryStream(), bw As New BinaryWriter(ms)
            bw.Write(40) : bw.Write(w) : bw.Write(h * 2)
            bw.Write(CShort(1)) : bw.Write(CShort(32))
            bw.Write(0) : bw.Write(pixels.Length + maskRow * h)
            bw.Write(0) : bw.Write(0) : bw.Write(0) : bw.Write(0)
            bw.Write(pixels)
            bw.Write(New Byte(maskRow * h - 1) {})
            bw.Flush()
            Return ms.ToArray()
        End Using
    End Function

End Module
