' Stand-in for MapWinGIS's symbology classes: shapefile categories (expressions that pick shapes), drawing options, colour schemes.
Imports System.Globalization

Namespace MapWinGIS
    Public Interface IShapefileCategories
        ReadOnly Property Item(index As Integer) As ShapefileCategory
    End Interface
    Public Interface IShapefileCategory
        Property DrawingOptions As ShapeDrawingOptions
    End Interface

    Public Class ShapefileCategories
        Implements IShapefileCategories
        Friend Sf As Shapefile
        Friend Version As Integer
        Private ReadOnly _items As New List(Of ShapefileCategory)

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ShapefileCategory Implements IShapefileCategories.Item
            Get
                If index < 0 OrElse index >= _items.Count Then Return Nothing
                Return _items(index)
            End Get
        End Property

        Public Function Add(name As String) As ShapefileCategory
            Dim c As New ShapefileCategory With {.Name = name}
            c.Owner = Me
            c.DrawingOptions = If(Sf Is Nothing, New ShapeDrawingOptions, Sf.DefaultDrawingOptions.Clone())
            _items.Add(c)
            Version += 1
            Return c
        End Function

        Public Function Remove(index As Integer) As Boolean
            If index < 0 OrElse index >= _items.Count Then Return False
            _items.RemoveAt(index)
            Version += 1
            Return True
        End Function

        Public Sub Clear()
            _items.Clear()
            Version += 1
        End Sub

        Public Sub ApplyExpressions()
            If Sf IsNot Nothing Then Sf.ApplyCategories()
        End Sub

        ' one category per value (unique values) or per class of values, with the expression that picks it
        Public Function Generate(fieldIndex As Integer, classificationType As tkClassificationType, numClasses As Integer) As Boolean
            If Sf Is Nothing OrElse fieldIndex < 0 OrElse fieldIndex >= Sf.NumFields Then Return False
            Clear()
            Dim fld = Sf.Field(fieldIndex)
            Dim name = "[" & fld.Name & "]"
            Dim vals = Sf.Rows.Select(Function(r) r(fieldIndex)).Where(Function(v) v IsNot Nothing).ToList()
            If classificationType = tkClassificationType.ctUniqueValues OrElse fld.Type = FieldType.STRING_FIELD Then
                Dim uniq = vals.Distinct().OrderBy(Function(v) v, Comparer(Of Object).Create(Function(a, b) Expressions.CompareValues(a, b))).ToList()
                If numClasses > 0 AndAlso uniq.Count > numClasses Then uniq = uniq.Take(numClasses).ToList()
                For Each v In uniq
                    Dim lit = If(fld.Type = FieldType.STRING_FIELD, """" & CStr(v) & """", Num(CDbl(v)))
                    Add(CStr(v)).Expression = name & " = " & lit
                Next
                Return True
            End If
            Dim nums = vals.Select(Function(v) CDbl(v)).Where(Function(v) Not Double.IsNaN(v)).OrderBy(Function(v) v).ToList()
            If nums.Count = 0 OrElse numClasses < 1 Then Return False
            Dim breaks As New List(Of Double) From {nums(0)}
            Select Case classificationType
                Case tkClassificationType.ctEqualIntervals
                    For k = 1 To numClasses - 1
                        breaks.Add(nums(0) + (nums.Last() - nums(0)) * k / numClasses)
                    Next
                Case tkClassificationType.ctEqualCount
                    For k = 1 To numClasses - 1
                        breaks.Add(nums(CInt(Math.Floor(k * nums.Count / numClasses))))
                    Next
                Case Else
                    breaks.AddRange(NaturalBreaks(nums, numClasses))
            End Select
            ' the last class may hold the largest value alone: its lower limit can equal the last one
            breaks = breaks.Distinct().ToList()
            breaks.Add(nums.Last())
            For k = 0 To breaks.Count - 2
                Dim last = k = breaks.Count - 2
                Add(Num(breaks(k)) & " - " & Num(breaks(k + 1))).Expression = name & " >= " & Num(breaks(k)) & " AND " & name & If(last, " <= ", " < ") & Num(breaks(k + 1))
            Next
            Return True
        End Function

        ' Jenks optimisation on at most 1000 sorted values; returns the inner class limits
        Private Shared Function NaturalBreaks(sorted As List(Of Double), n As Integer) As List(Of Double)
            Dim v = sorted
            If v.Count > 1000 Then v = Enumerable.Range(0, 1000).Select(Function(i) sorted(CInt(CLng(i) * (sorted.Count - 1) \ 999))).ToList()
            Dim m = v.Count
            n = Math.Min(n, m)
            Dim lower(m, n) As Integer, cost(m, n) As Double
            For j = 1 To n
                lower(1, j) = 1
                For i = 2 To m
                    cost(i, j) = Double.MaxValue
                Next
            Next
            For l = 2 To m
                Dim s1 As Double = 0, s2 As Double = 0, w As Double = 0, var As Double = 0
                For mm = 1 To l
                    Dim i3 = l - mm + 1
                    Dim val = v(i3 - 1)
                    s2 += val * val
                    s1 += val
                    w += 1
                    var = s2 - s1 * s1 / w
                    If i3 > 1 Then
                        For j = 2 To n
                            If cost(l, j) >= var + cost(i3 - 1, j - 1) Then
                                lower(l, j) = i3
                                cost(l, j) = var + cost(i3 - 1, j - 1)
                            End If
                        Next
                    End If
                Next
                lower(l, 1) = 1
                cost(l, 1) = var
            Next
            Dim res As New List(Of Double)
            Dim kk = m
            For j = n To 2 Step -1
                Dim id = lower(kk, j) - 1
                res.Insert(0, v(id))
                kk = lower(kk, j) - 1
            Next
            Return res
        End Function

        Private Shared Function Num(d As Double) As String
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function

        ' colours along the scheme: graduated from the first category to the last, or at random
        Public Sub ApplyColorScheme(type As tkColorSchemeType, scheme As ColorScheme)
            If scheme Is Nothing OrElse scheme.Breaks.Count = 0 Then Return
            Dim rnd As New Random
            For k = 0 To _items.Count - 1
                Dim t = If(type = tkColorSchemeType.ctSchemeRandom, rnd.NextDouble(), If(_items.Count = 1, 0, k / (_items.Count - 1)))
                Dim c = scheme.ColorAt(t)
                _items(k).DrawingOptions.FillColor = c
                If Sf IsNot Nothing AndAlso CInt(Sf.ShapefileType) Mod 10 = 3 Then _items(k).DrawingOptions.LineColor = c
            Next
        End Sub

        Public Function Serialize() As String
            Dim sb As New System.Text.StringBuilder("<ShapefileCategories>")
            For Each c In _items
                sb.Append("<ShapefileCategory Expression=""").Append(Esc(c.Expression)).Append(""" Name=""").Append(Esc(c.Name))
                sb.Append(""" FillColor=""").Append(c.DrawingOptions.FillColor).Append(""" LineColor=""").Append(c.DrawingOptions.LineColor).Append(""" />")
            Next
            Return sb.Append("</ShapefileCategories>").ToString()
        End Function
        Private Shared Function Esc(s As String) As String
            Return System.Security.SecurityElement.Escape(If(s, ""))
        End Function
    End Class

    Public Class ShapefileCategory
        Implements IShapefileCategory
        Friend Owner As ShapefileCategories
        Private _expression As String = ""
        Public Property DrawingOptions As New ShapeDrawingOptions Implements IShapefileCategory.DrawingOptions
        Public Property Name As String
        Public Property Expression As String
            Get
                Return _expression
            End Get
            Set(value As String)
                _expression = value
                If Owner IsNot Nothing Then Owner.Version += 1
            End Set
        End Property
    End Class

    ' Colours are OLE colours (red in the low byte), as ColorTranslator.ToWin32 gives them.
    Public Class ShapeDrawingOptions
        Public Property FillColor As UInteger = &HC0C0C0UI
        Public Property LineColor As UInteger
        Public Property LineWidth As Single = 1
        Public Property PointSize As Single = 8
        Public Property FillVisible As Boolean = True
        Public Property LineVisible As Boolean = True
        Public Property Visible As Boolean = True
        Public Property PointShape As tkPointShapeType
        Public Property FillTransparency As Single = 255
        Public Property LineTransparency As Single = 255
        Public Property LineStipple As tkDashStyle
        Public Property FillType As tkFillType
        Public Property FillGradientType As tkGradientType
        Public Property PointType As tkPointSymbolType
        Public Property PointRotation As Double
        Public Property PointSidesCount As Integer = 4
        Public Property PointSidesRatio As Single = 0.5
        Public Property VerticesVisible As Boolean
        Public Property VerticesColor As UInteger
        Public Property VerticesFillVisible As Boolean = True
        Public Property VerticesSize As Integer = 6
        Public Property VerticesType As Integer

        ' the symbol as shape, sides and rotation (the symbology form reads these back to know the symbol)
        Public Sub SetDefaultPointSymbol(symbol As tkDefaultPointSymbol)
            PointType = tkPointSymbolType.ptSymbolStandard
            PointSidesRatio = 0.5
            Select Case symbol
                Case tkDefaultPointSymbol.dpsCircle
                    SetSymbol(tkPointShapeType.ptShapeCircle, 4, 0)
                Case tkDefaultPointSymbol.dpsSquare
                    SetSymbol(tkPointShapeType.ptShapeRegular, 4, 45)
                Case tkDefaultPointSymbol.dpsDiamond
                    SetSymbol(tkPointShapeType.ptShapeRegular, 4, 0)
                Case tkDefaultPointSymbol.dpsTriangleUp
                    SetSymbol(tkPointShapeType.ptShapeRegular, 3, 90)
                Case tkDefaultPointSymbol.dpsTriangleDown
                    SetSymbol(tkPointShapeType.ptShapeRegular, 3, 30)
                Case tkDefaultPointSymbol.dpsTriangleLeft
                    SetSymbol(tkPointShapeType.ptShapeRegular, 3, 60)
                Case tkDefaultPointSymbol.dpsTriangleRight
                    SetSymbol(tkPointShapeType.ptShapeRegular, 3, 0)
                Case tkDefaultPointSymbol.dpsCross
                    SetSymbol(tkPointShapeType.ptShapeCross, 4, 0)
                Case tkDefaultPointSymbol.dpsXCross
                    SetSymbol(tkPointShapeType.ptShapeCross, 4, 45)
                Case tkDefaultPointSymbol.dpsAsterisk
                    SetSymbol(tkPointShapeType.ptShapeCross, 6, 0)
                Case tkDefaultPointSymbol.dpsStar
                    SetSymbol(tkPointShapeType.ptShapeStar, 5, 18)
                Case tkDefaultPointSymbol.dpsPentagon
                    SetSymbol(tkPointShapeType.ptShapeRegular, 5, 18)
                Case Else
                    SetSymbol(tkPointShapeType.ptShapeArrow, 4, 0)
            End Select
        End Sub
        Private Sub SetSymbol(shape As tkPointShapeType, sides As Integer, rotation As Double)
            PointShape = shape
            PointSidesCount = sides
            PointRotation = rotation
        End Sub

        ''' <summary>
        ''' Friend here, whereas MapWinGIS's ShapeDrawingOptions exposes Clone publicly.
        ''' MemberwiseClone makes a field-by-field shallow copy.
        ''' </summary>
        Friend Function Clone() As ShapeDrawingOptions
            Return CType(MemberwiseClone(), ShapeDrawingOptions)
        End Function
    End Class

    Public Class ColorScheme
        Friend Breaks As New List(Of KeyValuePair(Of Double, UInteger))
        Public Sub Clear()
            Breaks.Clear()
        End Sub
        Public Sub AddBreak(value As Double, color As UInteger)
            Breaks.Add(New KeyValuePair(Of Double, UInteger)(value, color))
        End Sub
        ' colour at a position from 0 to 1 along the breaks, blended between neighbours
        Friend Function ColorAt(t As Double) As UInteger
            Dim b = Breaks.OrderBy(Function(p) p.Key).ToList()
            Dim v = b(0).Key + t * (b.Last().Key - b(0).Key)
            For k = 0 To b.Count - 2
                If v <= b(k + 1).Key Then
                    Dim span = b(k + 1).Key - b(k).Key
                    Dim f = If(span = 0, 0, (v - b(k).Key) / span)
                    Dim c0 = b(k).Value, c1 = b(k + 1).Value
                    Dim res As UInteger = 0
                    For sh = 0 To 16 Step 8
                        Dim a = (c0 >> sh) And &HFFUI, z = (c1 >> sh) And &HFFUI
                        res = res Or (CUInt(Math.Round(a + (CDbl(z) - a) * f)) << sh)
                    Next
                    Return res
                End If
            Next
            Return b.Last().Value
        End Function
    End Class
End Namespace
