' Reading and writing of ESRI shapefiles (.shp geometry, .shx index, .dbf dBase III table) for the Shapefile stand-in.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace MapWinGIS
    Friend Module ShapefileIO
        Function DefaultEncoding() As Encoding
            Try
                Return Encoding.GetEncoding(1252)
            Catch ex As Exception
                Return Encoding.GetEncoding(28591)
            End Try
        End Function

        Private Function BaseName(fileName As String) As String
            Return Path.Combine(Path.GetDirectoryName(Path.GetFullPath(fileName)), Path.GetFileNameWithoutExtension(fileName))
        End Function

        ' ---- reading
        Sub Read(sf As Shapefile, fileName As String)
            Dim b = BaseName(fileName)
            Dim cpg = b & ".cpg"
            sf.Encoding = If(File.Exists(cpg) AndAlso File.ReadAllText(cpg).ToUpperInvariant().Contains("UTF"), New UTF8Encoding(False), DefaultEncoding())
            ReadDbf(sf, b & ".dbf")
            Using r As New BinaryReader(File.OpenRead(b & ".shp"))
                r.BaseStream.Position = 32
                sf.ShapefileType = CType(r.ReadInt32(), ShpfileType)
                r.BaseStream.Position = 100
                While r.BaseStream.Position + 8 <= r.BaseStream.Length
                    r.ReadInt32()
                    Dim words = BigEndian(r.ReadInt32())
                    Dim next_ = r.BaseStream.Position + 2L * words
                    sf.EditInsertShape(ReadShape(r, sf.ShapefileType), sf.NumShapes)
                    r.BaseStream.Position = next_
                End While
            End Using
            If File.Exists(b & ".dbf") Then ReadDbfRows(sf, b & ".dbf")
        End Sub

        Private Function ReadShape(r As BinaryReader, fileType As ShpfileType) As Shape
            Dim s As New Shape
            Dim t = r.ReadInt32()
            s.Create(If(t = 0, fileType, CType(t, ShpfileType)))
            ' Only X and Y are read, and for Z and M types the remaining values are skipped when
            ' the stream moves to the next record, while MapWinGIS keeps them.
            Select Case t Mod 10
                Case 1
                    s.Pts.Add(New Point With {.x = r.ReadDouble(), .y = r.ReadDouble()})
                Case 8
                    r.BaseStream.Position += 32
                    Dim n = r.ReadInt32()
                    For k = 1 To n
                        s.Pts.Add(New Point With {.x = r.ReadDouble(), .y = r.ReadDouble()})
                    Next
                Case 3, 5
                    r.BaseStream.Position += 32
                    Dim np = r.ReadInt32(), n = r.ReadInt32()
                    For k = 1 To np
                        s.Parts.Add(r.ReadInt32())
                    Next
                    For k = 1 To n
                        s.Pts.Add(New Point With {.x = r.ReadDouble(), .y = r.ReadDouble()})
                    Next
            End Select
            Return s
        End Function

        Private Function BigEndian(v As Integer) As Integer
            Dim b = BitConverter.GetBytes(v)
            Array.Reverse(b)
            Return BitConverter.ToInt32(b, 0)
        End Function

        Private Sub ReadDbf(sf As Shapefile, fileName As String)
            If Not File.Exists(fileName) Then Return
            Using r As New BinaryReader(File.OpenRead(fileName))
                r.BaseStream.Position = 32
                Do
                    Dim d = r.ReadBytes(32)
                    If d.Length < 32 OrElse d(0) = &HD Then Exit Do
                    Dim nameLen = Array.IndexOf(d, CByte(0))
                    If nameLen < 0 OrElse nameLen > 11 Then nameLen = 11
                    Dim f As New Field With {.Name = sf.Encoding.GetString(d, 0, nameLen).Trim(), .Width = d(16), .Precision = d(17)}
                    Select Case ChrW(d(11))
                        Case "N"c, "F"c
                            f.Type = If(d(17) = 0, FieldType.INTEGER_FIELD, FieldType.DOUBLE_FIELD)
                        Case Else
                            f.Type = FieldType.STRING_FIELD
                    End Select
                    sf.Fields.Add(f)
                Loop
            End Using
        End Sub

        Private Sub ReadDbfRows(sf As Shapefile, fileName As String)
            Dim data = File.ReadAllBytes(fileName)
            Dim n = BitConverter.ToInt32(data, 4), headLen = BitConverter.ToInt16(data, 8), recLen = BitConverter.ToInt16(data, 10)
            For i = 0 To Math.Min(n, sf.Rows.Count) - 1
                Dim pos = headLen + i * recLen + 1
                For k = 0 To sf.Fields.Count - 1
                    Dim f = sf.Fields(k)
                    If pos + f.Width > data.Length Then Exit For
                    Dim txt = sf.Encoding.GetString(data, pos, f.Width).Trim()
                    pos += f.Width
                    Dim v As Object = txt.TrimEnd(ChrW(0))
                    If f.Type <> FieldType.STRING_FIELD Then
                        Dim d As Double
                        If Not Double.TryParse(txt, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then d = 0
                        If f.Type = FieldType.INTEGER_FIELD AndAlso Math.Abs(d) <= Integer.MaxValue Then v = CInt(d) Else v = d
                    End If
                    sf.Rows(i)(k) = v
                Next
            Next
        End Sub

        ' ---- writing
        Sub Write(sf As Shapefile, fileName As String)
            Dim b = BaseName(fileName)
            ' Every shape is written as its 2D base type, so Z and M values are not saved, unlike
            ' MapWinGIS, which keeps the shapefile's own type.
            Dim baseType = CInt(sf.ShapefileType) Mod 10
            Dim recs As New List(Of Byte())
            For Each s In sf.Shapes
                recs.Add(ShapeRecord(s, baseType))
            Next
            Dim e = sf.Extents
            Dim shpLen = 100 + recs.Sum(Function(x) x.Length + 8)
            Using shp As New BinaryWriter(File.Create(b & ".shp")), shx As New BinaryWriter(File.Create(b & ".shx"))
                Header(shp, shpLen, baseType, e)
                Header(shx, 100 + 8 * recs.Count, baseType, e)
                For k = 0 To recs.Count - 1
                    shx.Write(BigEndian(CInt(shp.BaseStream.Position \ 2)))
                    shx.Write(BigEndian(recs(k).Length \ 2))
                    shp.Write(BigEndian(k + 1))
                    shp.Write(BigEndian(recs(k).Length \ 2))
                    shp.Write(recs(k))
                Next
            End Using
            WriteDbf(sf, b & ".dbf")
            If TypeOf sf.Encoding Is UTF8Encoding Then File.WriteAllText(b & ".cpg", "UTF-8")
        End Sub

        Private Sub Header(w As BinaryWriter, byteLen As Integer, type As Integer, e As Extents)
            w.Write(BigEndian(9994))
            w.Write(New Byte(19) {})
            w.Write(BigEndian(byteLen \ 2))
            w.Write(1000)
            w.Write(type)
            For Each v In {e.xMin, e.yMin, e.xMax, e.yMax, 0.0, 0.0, 0.0, 0.0}
                w.Write(v)
            Next
        End Sub

        Private Function ShapeRecord(s As Shape, type As Integer) As Byte()
            Using ms As New MemoryStream, w As New BinaryWriter(ms)
                If s.Pts.Count = 0 Then
                    w.Write(0)
                ElseIf type = 1 Then
                    w.Write(1)
                    w.Write(s.Pts(0).x)
                    w.Write(s.Pts(0).y)
                Else
                    Dim e = s.Extents
                    w.Write(type)
                    For Each v In {e.xMin, e.yMin, e.xMax, e.yMax}
                        w.Write(v)
                    Next
                    If type <> 8 Then
                        Dim starts = s.PartStarts()
                        w.Write(starts.Count)
                        w.Write(s.Pts.Count)
                        For Each p In starts
                            w.Write(p)
                        Next
                    Else
                        w.Write(s.Pts.Count)
                    End If
                    For Each p In s.Pts
                        w.Write(p.x)
                        w.Write(p.y)
                    Next
                End If
                Return ms.ToArray()
            End Using
        End Function

        Private Function CellText(f As Field, v As Object, decimals As Integer) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Try
                Select Case f.Type
                    Case FieldType.INTEGER_FIELD
                        Return CLng(v).ToString(CultureInfo.InvariantCulture)
                    Case FieldType.DOUBLE_FIELD
                        Dim s = CDbl(v).ToString("F" & decimals, CultureInfo.InvariantCulture)
                        If s.Length > 254 Then s = CDbl(v).ToString("E15", CultureInfo.InvariantCulture)
                        Return s
                End Select
            Catch ex As Exception
                Return ""
            End Try
            Return CStr(v)
        End Function

        Private Sub WriteDbf(sf As Shapefile, fileName As String)
            Dim enc = sf.Encoding
            Dim nf = sf.Fields.Count
            Dim decs(nf - 1) As Integer, widths(nf - 1) As Integer
            Dim cells(sf.Rows.Count - 1, nf - 1)() As Byte
            For k = 0 To nf - 1
                Dim f = sf.Fields(k)
                decs(k) = If(f.Type = FieldType.DOUBLE_FIELD, If(f.Precision > 0, Math.Min(f.Precision, 15), 15), 0)
                widths(k) = Math.Max(1, f.Width)
                For i = 0 To sf.Rows.Count - 1
                    cells(i, k) = enc.GetBytes(CellText(f, sf.Rows(i)(k), decs(k)))
                    widths(k) = Math.Max(widths(k), cells(i, k).Length)
                Next
                widths(k) = Math.Min(254, Math.Max(widths(k), If(decs(k) > 0, decs(k) + 2, 1)))
            Next
            Using w As New BinaryWriter(File.Create(fileName))
                Dim now = Date.Now
                w.Write(CByte(3))
                w.Write({CByte(now.Year - 1900), CByte(now.Month), CByte(now.Day)})
                w.Write(sf.Rows.Count)
                w.Write(CShort(32 + 32 * nf + 1))
                w.Write(CShort(1 + widths.Sum()))
                Dim rest(19) As Byte
                If enc.CodePage = 1252 Then rest(17) = &H57
                w.Write(rest)
                Dim used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For k = 0 To nf - 1
                    Dim d(31) As Byte
                    Dim nm = enc.GetBytes(sf.Fields(k).Name)
                    If nm.Length > 10 Then ReDim Preserve nm(9)
                    If Not used.Add(enc.GetString(nm)) Then
                        nm = enc.GetBytes(enc.GetString(nm, 0, Math.Min(7, nm.Length)) & "_" & k)
                        used.Add(enc.GetString(nm))
                    End If
                    Array.Copy(nm, d, Math.Min(10, nm.Length))
                    d(11) = CByte(AscW(If(sf.Fields(k).Type = FieldType.STRING_FIELD, "C"c, "N"c)))
                    d(16) = CByte(widths(k))
                    d(17) = CByte(decs(k))
                    w.Write(d)
                Next
                w.Write(CByte(&HD))
                For i = 0 To sf.Rows.Count - 1
                    w.Write(CByte(&H20))
                    For k = 0 To nf - 1
                        Dim c = cells(i, k)
                        If c.Length > widths(k) Then ReDim Preserve c(widths(k) - 1)
                        Dim pad = Enumerable.Repeat(CByte(&H20), widths(k) - c.Length).ToArray()
                        If sf.Fields(k).Type = FieldType.STRING_FIELD Then
                            w.Write(c) : w.Write(pad)
                        Else
                            w.Write(pad) : w.Write(c)
                        End If
                    Next
                Next
                w.Write(CByte(&H1A))
            End Using
        End Sub
    End Module
End Namespace
