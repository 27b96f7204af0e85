' Stand-in for MapWinGIS's Image class (a raster opened from a file, placed by its world file) and the small classes the program only creates.
Imports System.Globalization
Imports System.IO

Namespace MapWinGIS
    Public Class Image
        ' the picture to paint and where (not called by the program: for the map control)
        Friend Property Picture As System.Drawing.Bitmap
        Public ReadOnly Property Extents As New Extents
        Public ReadOnly Property Filename As String = ""

        ' bmp, jpg, png, gif, tif through System.Drawing; asc (ESRI ASCII grid) as grey levels
        Public Function Open(imageFileName As String, Optional fileType As ImageType = ImageType.USE_FILE_EXTENSION, Optional inRam As Boolean = True, Optional cBack As Object = Nothing) As Boolean
            ' The fileType, inRam and cBack arguments are ignored in this stub: the format always
            ' comes from the file extension and the whole picture is loaded into memory.
            ' MapWinGIS's Image.Open, by contrast, can take the format from fileType and uses
            ' inRam to choose between keeping the image in memory or reading it from disk.
            Try
                If Path.GetExtension(imageFileName).ToLowerInvariant() = ".asc" Then
                    OpenAsc(imageFileName)
                Else
                    ' read through a stream, so a path in the program's '\' form opens as on Windows
                    Using st As Stream = File.OpenRead(imageFileName), src As New System.Drawing.Bitmap(st)
                        Picture = New System.Drawing.Bitmap(src)
                    End Using
                    Dim w = WorldFile(imageFileName)
                    If w Is Nothing Then
                        Extents.SetBounds(0, 0, 0, Picture.Width, Picture.Height, 0)
                    Else
                        Dim x0 = w(4) - w(0) / 2, y0 = w(5) - w(3) / 2
                        Extents.SetBounds(x0, y0, 0, x0 + w(0) * Picture.Width, y0 + w(3) * Picture.Height, 0)
                    End If
                End If
                _Filename = imageFileName
                Return True
            Catch ex As Exception
                Picture = Nothing
                Return False
            End Try
        End Function

        Private Shared Function WorldFile(imageFileName As String) As Double()
            Dim ext = Path.GetExtension(imageFileName)
            Dim names = {If(ext.Length >= 3, ext.Substring(0, 2) & ext.Substring(ext.Length - 1), ext) & "w", ext & "w", ".wld"}
            For Each n In names
                Dim f = Path.ChangeExtension(imageFileName, n)
                If File.Exists(f) Then
                    Dim v = File.ReadAllLines(f).Where(Function(l) l.Trim() <> "").Take(6).Select(Function(l) Double.Parse(l.Trim(), CultureInfo.InvariantCulture)).ToArray()
                    If v.Length = 6 Then Return v
                End If
            Next
            Return Nothing
        End Function

        Private Sub OpenAsc(fileName As String)
            Dim tokens = File.ReadAllText(fileName).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim head As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            Dim k = 0
            While k < tokens.Length - 1 AndAlso Char.IsLetter(tokens(k)(0))
                head(tokens(k)) = Double.Parse(tokens(k + 1), CultureInfo.InvariantCulture)
                k += 2
            End While
            Dim nc = CInt(head("ncols")), nr = CInt(head("nrows")), cs = head("cellsize")
            Dim nodata = If(head.ContainsKey("nodata_value"), head("nodata_value"), Double.NaN)
            Dim x0 = If(head.ContainsKey("xllcorner"), head("xllcorner"), head("xllcenter") - cs / 2)
            Dim y0 = If(head.ContainsKey("yllcorner"), head("yllcorner"), head("yllcenter") - cs / 2)
            Dim vals(nr * nc - 1) As Double
            For i = 0 To vals.Length - 1
                vals(i) = Double.Parse(tokens(k + i), CultureInfo.InvariantCulture)
            Next
            Dim good = vals.Where(Function(v) v <> nodata).ToList()
            Dim lo = If(good.Count > 0, good.Min(), 0), hi = If(good.Count > 0, good.Max(), 1)
            Picture = New System.Drawing.Bitmap(nc, nr)
            For r = 0 To nr - 1
                For c = 0 To nc - 1
                    Dim v = vals(r * nc + c)
                    If v = nodata Then
                        Picture.SetPixel(c, r, System.Drawing.Color.Transparent)
                    Else
                        Dim g = If(hi > lo, CInt(255 * (v - lo) / (hi - lo)), 128)
                        Picture.SetPixel(c, r, System.Drawing.Color.FromArgb(g, g, g))
                    End If
                Next
            Next
            Extents.SetBounds(x0, y0, 0, x0 + nc * cs, y0 + nr * cs, 0)
        End Sub
    End Class

    Public Class Grid
    End Class
    Public Class Labels
    End Class
    Public Class LinePattern
    End Class
    Public Class LinePatternClass
        Inherits LinePattern
    End Class
    Public Class LineSegment
    End Class
    Public Class LineSegmentClass
        Inherits LineSegment
    End Class
End Namespace
