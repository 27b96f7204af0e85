' Stand-in for MapWinGIS's Shape, Point, Extents and Field classes: real 2D geometry kept in memory.
Imports System.Globalization

Namespace MapWinGIS
    Public Class Point
        ''' <summary>
        ''' Only x and y are held here, while MapWinGIS's Point also has Z and M, so Z and M shape
        ''' types built from these points carry no such values in this stub.
        ''' </summary>
        Public Property x As Double
        Public Property y As Double
    End Class

    Public Class Extents
        Private _x0, _y0, _x1, _y1 As Double
        Public ReadOnly Property xMin As Double
            Get
                Return _x0
            End Get
        End Property
        Public ReadOnly Property yMin As Double
            Get
                Return _y0
            End Get
        End Property
        Public ReadOnly Property xMax As Double
            Get
                Return _x1
            End Get
        End Property
        Public ReadOnly Property yMax As Double
            Get
                Return _y1
            End Get
        End Property
        Public Sub SetBounds(xMin As Double, yMin As Double, zMin As Double, xMax As Double, yMax As Double, zMax As Double)
            ' zMin and zMax are ignored here and this class keeps no z bounds, unlike MapWinGIS's
            ' Extents, which stores them for its zMin and zMax properties.
            _x0 = Math.Min(xMin, xMax)
            _x1 = Math.Max(xMin, xMax)
            _y0 = Math.Min(yMin, yMax)
            _y1 = Math.Max(yMin, yMax)
        End Sub
    End Class

    Public Class Field
        Public Property Name As String = ""
        Public Property Type As FieldType
        Public Property Width As Integer
        Public Property Precision As Integer
        Public Function Clone() As Field
            Return New Field With {.Name = Name, .Type = Type, .Width = Width, .Precision = Precision}
        End Function
    End Class
    Public Class FieldClass
        Inherits Field
    End Class

    Public Class Shape
        Friend Pts As New List(Of Point)
        Friend Parts As New List(Of Integer)
        Public Property ShapeType As ShpfileType

        Public Function Create(shpType As ShpfileType) As Boolean
            ShapeType = shpType
            Pts.Clear()
            Parts.Clear()
            Return True
        End Function

        Public ReadOnly Property numPoints As Integer
            Get
                Return Pts.Count
            End Get
        End Property

        Public ReadOnly Property NumParts As Integer
            Get
                Return PartStarts().Count
            End Get
        End Property

        Public Property Point(index As Integer) As Point
            Get
                If index < 0 OrElse index >= Pts.Count Then Return Nothing
                Return Pts(index)
            End Get
            Set(value As Point)
                If index >= 0 AndAlso index < Pts.Count AndAlso value IsNot Nothing Then Pts(index) = New Point With {.x = value.x, .y = value.y}
            End Set
        End Property

        Public Property Part(index As Integer) As Integer
            Get
                Dim p = PartStarts()
                If index < 0 OrElse index >= p.Count Then Return -1
                Return p(index)
            End Get
            Set(value As Integer)
                If Parts.Count = 0 Then Parts.AddRange(PartStarts())
                If index >= 0 AndAlso index < Parts.Count Then Parts(index) = value
            End Set
        End Property

        Public Function InsertPoint(newPoint As Point, pointIndex As Integer) As Boolean
            If newPoint Is Nothing Then Return False
            If pointIndex < 0 OrElse pointIndex > Pts.Count Then pointIndex = Pts.Count
            Pts.Insert(pointIndex, New Point With {.x = newPoint.x, .y = newPoint.y})
            For k = 0 To Parts.Count - 1
                If Parts(k) > pointIndex Then Parts(k) += 1
            Next
            Return True
        End Function

        Public ReadOnly Property Extents As Extents
            Get
                Dim e As New Extents
                If Pts.Count > 0 Then e.SetBounds(Pts.Min(Function(p) p.x), Pts.Min(Function(p) p.y), 0, Pts.Max(Function(p) p.x), Pts.Max(Function(p) p.y), 0)
                Return e
            End Get
        End Property

        Public ReadOnly Property Center As Point
            Get
                Dim e = Extents
                Return New Point With {.x = (e.xMin + e.xMax) / 2, .y = (e.yMin + e.yMax) / 2}
            End Get
        End Property

        Public ReadOnly Property Area As Double
            Get
                If Not IsPolygon() Then Return 0
                Dim s As Double = 0
                For Each r In Rings()
                    s += SignedArea(r)
                Next
                Return Math.Abs(s)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Dim s As Double = 0
                If IsPoint() Then Return 0
                For Each r In Rings()
                    For k = 1 To r.Count - 1
                        s += Dist(r(k - 1), r(k))
                    Next
                Next
                Return s
            End Get
        End Property

        Public ReadOnly Property Perimeter As Double
            Get
                If IsPolygon() Then Return Length
                Return 0
            End Get
        End Property

        Public ReadOnly Property Centroid As Point
            Get
                Dim c As New Point
                If Pts.Count = 0 Then Return c
                If IsPolygon() Then
                    Dim a As Double = 0, cx As Double = 0, cy As Double = 0
                    For Each r In Rings()
                        For k = 0 To r.Count - 2
                            Dim f = r(k).x * r(k + 1).y - r(k + 1).x * r(k).y
                            a += f
                            cx += (r(k).x + r(k + 1).x) * f
                            cy += (r(k).y + r(k + 1).y) * f
                        Next
                    Next
                    If a <> 0 Then
                        c.x = cx / (3 * a)
                        c.y = cy / (3 * a)
                        Return c
                    End If
                ElseIf Not IsPoint() AndAlso Length > 0 Then
                    Dim l As Double = 0
                    For Each r In Rings()
                        For k = 1 To r.Count - 1
                            Dim d = Dist(r(k - 1), r(k))
                            c.x += (r(k - 1).x + r(k).x) / 2 * d
                            c.y += (r(k - 1).y + r(k).y) / 2 * d
                            l += d
                        Next
                    Next
                    c.x /= l
                    c.y /= l
                    Return c
                End If
                c.x = Pts.Average(Function(p) p.x)
                c.y = Pts.Average(Function(p) p.y)
                Return c
            End Get
        End Property

        Public Function ConvexHull() As Shape
            Dim ps = Pts.OrderBy(Function(p) p.x).ThenBy(Function(p) p.y).ToList()
            Dim hull As New List(Of Point)
            For pass = 0 To 1
                Dim start = hull.Count
                For Each p In ps
                    While hull.Count >= start + 2 AndAlso Cross(hull(hull.Count - 2), hull(hull.Count - 1), p) >= 0
                        hull.RemoveAt(hull.Count - 1)
                    End While
                    hull.Add(p)
                Next
                hull.RemoveAt(hull.Count - 1)
                ps.Reverse()
            Next
            Dim res As New Shape
            res.Create(ShpfileType.SHP_POLYGON)
            For Each p In hull
                res.InsertPoint(p, res.numPoints)
            Next
            If hull.Count > 0 Then res.InsertPoint(hull(0), res.numPoints)
            Return res
        End Function

        Public Function SerializeToString() As String
            Dim sb As New System.Text.StringBuilder
            sb.Append(CInt(ShapeType)).Append(";")
            If Not IsPoint() Then
                For Each s In PartStarts()
                    sb.Append(s).Append(";")
                Next
            End If
            For Each p In Pts
                sb.Append(p.x.ToString("R", CultureInfo.CurrentCulture)).Append("|").Append(p.y.ToString("R", CultureInfo.CurrentCulture)).Append("|")
            Next
            Return sb.ToString()
        End Function

        Public Function CreateFromString(serialized As String) As Boolean
            Dim tok = serialized.Split(";"c)
            If tok.Length < 2 Then Return False
            Create(CType(CInt(tok(0)), ShpfileType))
            For k = 1 To tok.Length - 2
                If tok(k).Trim() <> "" Then Parts.Add(CInt(tok(k)))
            Next
            Dim c = tok(tok.Length - 1).Split("|"c).Where(Function(s) s.Trim() <> "").ToArray()
            For k = 0 To c.Length - 2 Step 2
                Pts.Add(New Point With {.x = Double.Parse(c(k), CultureInfo.CurrentCulture), .y = Double.Parse(c(k + 1), CultureInfo.CurrentCulture)})
            Next
            Return True
        End Function

        Friend Function PartStarts() As List(Of Integer)
            If IsPoint() Then Return New List(Of Integer)
            If Parts.Count > 0 Then Return New List(Of Integer)(Parts)
            If Pts.Count > 0 Then Return New List(Of Integer) From {0}
            Return New List(Of Integer)
        End Function

        Friend Function Rings() As List(Of List(Of Point))
            Dim res As New List(Of List(Of Point))
            Dim st = PartStarts()
            For k = 0 To st.Count - 1
                Dim a = st(k)
                Dim b = If(k + 1 < st.Count, st(k + 1), Pts.Count)
                If a >= 0 AndAlso b <= Pts.Count AndAlso b > a Then res.Add(Pts.GetRange(a, b - a))
            Next
            Return res
        End Function

        Friend Function Copy() As Shape
            Dim s As New Shape With {.ShapeType = ShapeType}
            For Each p In Pts
                s.Pts.Add(New Point With {.x = p.x, .y = p.y})
            Next
            s.Parts.AddRange(Parts)
            Return s
        End Function

        Friend Function BaseType() As Integer
            Return CInt(ShapeType) Mod 10
        End Function
        Friend Function IsPoint() As Boolean
            Return BaseType() = 1 OrElse BaseType() = 8 OrElse ShapeType = ShpfileType.SHP_NULLSHAPE
        End Function
        Friend Function IsPolygon() As Boolean
            Return BaseType() = 5
        End Function

        Friend Shared Function SignedArea(r As List(Of Point)) As Double
            Dim s As Double = 0
            For k = 0 To r.Count - 1
                Dim n = (k + 1) Mod r.Count
                s += r(k).x * r(n).y - r(n).x * r(k).y
            Next
            Return s / 2
        End Function
        Friend Shared Function Dist(a As Point, b As Point) As Double
            Return Math.Sqrt((a.x - b.x) ^ 2 + (a.y - b.y) ^ 2)
        End Function
        Friend Shared Function Cross(o As Point, a As Point, b As Point) As Double
            Return (a.x - o.x) * (b.y - o.y) - (a.y - o.y) * (b.x - o.x)
        End Function

        Friend Function Contains(x As Double, y As Double) As Boolean
            Dim inside = False
            For Each r In Rings()
                Dim j = r.Count - 1
                For i = 0 To r.Count - 1
                    If (r(i).y > y) <> (r(j).y > y) AndAlso x < (r(j).x - r(i).x) * (y - r(i).y) / (r(j).y - r(i).y) + r(i).x Then inside = Not inside
                    j = i
                Next
            Next
            Return inside
        End Function

        ' true when the two geometries share at least one point
        Friend Function Intersects(other As Shape) As Boolean
            If Pts.Count = 0 OrElse other.Pts.Count = 0 Then Return False
            Dim sa = Segments(), sb = other.Segments()
            For Each a In sa
                For Each b In sb
                    If SegmentsMeet(a(0), a(1), b(0), b(1)) Then Return True
                Next
            Next
            If IsPolygon() AndAlso other.Pts.Any(Function(p) Contains(p.x, p.y)) Then Return True
            If other.IsPolygon() AndAlso Pts.Any(Function(p) other.Contains(p.x, p.y)) Then Return True
            Return False
        End Function

        Private Function Segments() As List(Of Point())
            Dim res As New List(Of Point())
            If IsPoint() Then
                For Each p In Pts
                    res.Add({p, p})
                Next
                Return res
            End If
            For Each r In Rings()
                If r.Count = 1 Then res.Add({r(0), r(0)})
                For k = 1 To r.Count - 1
                    res.Add({r(k - 1), r(k)})
                Next
            Next
            Return res
        End Function

        Private Shared Function SegmentsMeet(p1 As Point, p2 As Point, q1 As Point, q2 As Point) As Boolean
            Dim d1 = Cross(q1, q2, p1), d2 = Cross(q1, q2, p2), d3 = Cross(p1, p2, q1), d4 = Cross(p1, p2, q2)
            If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
            Return (d1 = 0 AndAlso OnSeg(q1, q2, p1)) OrElse (d2 = 0 AndAlso OnSeg(q1, q2, p2)) OrElse (d3 = 0 AndAlso OnSeg(p1, p2, q1)) OrElse (d4 = 0 AndAlso OnSeg(p1, p2, q2))
        End Function
        Private Shared Function OnSeg(a As Point, b As Point, p As Point) As Boolean
            Return p.x >= Math.Min(a.x, b.x) AndAlso p.x <= Math.Max(a.x, b.x) AndAlso p.y >= Math.Min(a.y, b.y) AndAlso p.y <= Math.Max(a.y, b.y)
        End Function
    End Class
    Public Class ShapeClass
        Inherits Shape
    End Class
End Namespace
