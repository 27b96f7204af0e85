' Stand-in for MapWinGIS's Shapefile class: shapes, attribute table and selection in memory, read from and written to .shp/.shx/.dbf.
Namespace MapWinGIS
    Public Interface IShapefile
        ReadOnly Property Categories As ShapefileCategories
        ReadOnly Property CellValue(fieldIndex As Integer, shapeIndex As Integer) As Object
        Property CollisionMode As tkCollisionMode
        Property DefaultDrawingOptions As ShapeDrawingOptions
        ReadOnly Property Field(fieldIndex As Integer) As Field
        ReadOnly Property Filename As String
        ReadOnly Property NumFields As Integer
        ReadOnly Property NumSelected As Integer
        ReadOnly Property NumShapes As Integer
        Property SelectionAppearance As tkSelectionAppearance
        Property SelectionDrawingOptions As ShapeDrawingOptions
        ReadOnly Property ShapeCategory(shapeIndex As Integer) As Integer
    End Interface

    ' holds the two indexed properties so that Shapefile can also offer get_ShapeCategory / set_ShapeSelected as methods
    Public MustInherit Class ShapefileBase
        Public Property ShapeSelected(index As Integer) As Boolean
            Get
                Return GetSelected(index)
            End Get
            Set(value As Boolean)
                SetSelected(index, value)
            End Set
        End Property
        Public Property ShapeCategory(index As Integer) As Integer
            Get
                Return GetCategory(index)
            End Get
            Set(value As Integer)
                SetCategory(index, value)
            End Set
        End Property
        Protected MustOverride Function GetSelected(index As Integer) As Boolean
        Protected MustOverride Sub SetSelected(index As Integer, value As Boolean)
        Protected MustOverride Function GetCategory(index As Integer) As Integer
        Protected MustOverride Sub SetCategory(index As Integer, value As Integer)
    End Class

    Public Class Shapefile
        Inherits ShapefileBase
        Implements IShapefile

        Friend Shapes As New List(Of Shape)
        Friend Rows As New List(Of List(Of Object))
        Friend Fields As New List(Of Field)
        Private _sel As New List(Of Boolean)
        Private _cat As New List(Of Integer)
        Private _catKey As String = ""
        Private _dataVersion As Integer
        Private _filename As String = ""
        Private _new As Boolean
        Private _table As Table
        Friend Encoding As System.Text.Encoding = ShapefileIO.DefaultEncoding()

        Public Sub New()
            Categories = New ShapefileCategories With {.Sf = Me}
        End Sub

        Public Property ShapefileType As ShpfileType
        Public Property DefaultDrawingOptions As New ShapeDrawingOptions Implements IShapefile.DefaultDrawingOptions
        Public Property SelectionDrawingOptions As New ShapeDrawingOptions With {.FillColor = &HFFFFUI, .LineColor = &HFFFFUI} Implements IShapefile.SelectionDrawingOptions
        Public ReadOnly Property Categories As ShapefileCategories Implements IShapefile.Categories
        Public Property CollisionMode As tkCollisionMode Implements IShapefile.CollisionMode
        Public Property SelectionAppearance As tkSelectionAppearance Implements IShapefile.SelectionAppearance
        ''' <summary>
        ''' UseSpatialIndex and FastMode are only stored, and nothing here reads them, while
        ''' MapWinGIS changes how it reads and searches shapes by them.
        ''' </summary>
        Public Property UseSpatialIndex As Boolean
        Public Property FastMode As Boolean

        Public ReadOnly Property Filename As String Implements IShapefile.Filename
            Get
                Return _filename
            End Get
        End Property

        Public ReadOnly Property CdlgFilter As String
            Get
                Return "ESRI Shapefiles (*.shp)|*.shp"
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                If _table Is Nothing Then _table = New Table(Me)
                Return _table
            End Get
        End Property

        Public ReadOnly Property NumShapes As Integer Implements IShapefile.NumShapes
            Get
                Return Shapes.Count
            End Get
        End Property

        Public ReadOnly Property NumFields As Integer Implements IShapefile.NumFields
            Get
                Return Fields.Count
            End Get
        End Property

        Public ReadOnly Property Shape(index As Integer) As Shape
            Get
                If index < 0 OrElse index >= Shapes.Count Then Return Nothing
                Return Shapes(index)
            End Get
        End Property

        Public ReadOnly Property Field(fieldIndex As Integer) As Field Implements IShapefile.Field
            Get
                If fieldIndex < 0 OrElse fieldIndex >= Fields.Count Then Return Nothing
                Return Fields(fieldIndex)
            End Get
        End Property

        Public ReadOnly Property CellValue(fieldIndex As Integer, shapeIndex As Integer) As Object Implements IShapefile.CellValue
            Get
                If fieldIndex < 0 OrElse fieldIndex >= Fields.Count OrElse shapeIndex < 0 OrElse shapeIndex >= Rows.Count Then Return Nothing
                Return Rows(shapeIndex)(fieldIndex)
            End Get
        End Property

        Public ReadOnly Property Extents As Extents
            Get
                Dim e As New Extents
                Dim pts = Shapes.SelectMany(Function(s) s.Pts).ToList()
                If pts.Count > 0 Then e.SetBounds(pts.Min(Function(p) p.x), pts.Min(Function(p) p.y), 0, pts.Max(Function(p) p.x), pts.Max(Function(p) p.y), 0)
                Return e
            End Get
        End Property

        ' ---- files
        Public Function Open(shpFileName As String, Optional cBack As Object = Nothing) As Boolean
            ' The callback is never used, while MapWinGIS reports progress through it.
            Close()
            Try
                ShapefileIO.Read(Me, shpFileName)
            Catch ex As Exception
                Close()
                Return False
            End Try
            _filename = shpFileName
            Return True
        End Function

        Public Function CreateNew(shpFileName As String, shpType As ShpfileType) As Boolean
            Close()
            ShapefileType = shpType
            _filename = If(shpFileName, "")
            _new = _filename <> ""
            Return True
        End Function

        Public Function CreateNewWithShapeID(shpFileName As String, shpType As ShpfileType) As Boolean
            ' field 0 holds the shape's ID: its callers read their own fields from 1 (Mesure's X and Y)
            Return CreateNew(shpFileName, shpType) AndAlso EditInsertField(New Field With {.Name = "MWShapeID", .Type = FieldType.INTEGER_FIELD, .Width = 10}, 0)
        End Function

        Public Function SaveAs(shpFileName As String, Optional cBack As Object = Nothing) As Boolean
            Try
                ShapefileIO.Write(Me, shpFileName)
            Catch ex As Exception
                Return False
            End Try
            _filename = shpFileName
            _new = False
            Return True
        End Function

        Public Function Save(Optional cBack As Object = Nothing) As Boolean
            If _filename = "" Then Return False
            Return SaveAs(_filename)
        End Function

        Public Function Close() As Boolean
            ' a new shapefile keeps its shapes in its file
            If _new Then SaveAs(_filename)
            Shapes.Clear()
            Rows.Clear()
            Fields.Clear()
            _sel.Clear()
            _cat.Clear()
            _filename = ""
            Changed()
            Return True
        End Function

        ''' <summary>
        ''' This stub builds no index and only reports whether the file exists, unlike MapWinGIS,
        ''' which builds a spatial index for the shapefile.
        ''' </summary>
        Public Function CreateSpatialIndex(shpFileName As String) As Boolean
            Return IO.File.Exists(shpFileName)
        End Function

        ' ---- editing
        Public Function StartEditingShapes(Optional startEditTable As Boolean = True, Optional cBack As Object = Nothing) As Boolean
            ' This always returns True and changes no state, so edits work here without it, while
            ' MapWinGIS rejects shape edits when the shapefile is not in editing mode.
            Return True
        End Function

        Public Function StopEditingShapes(Optional applyChanges As Boolean = True, Optional stopEditTable As Boolean = True, Optional cBack As Object = Nothing) As Boolean
            If applyChanges AndAlso _filename <> "" Then Return SaveAs(_filename)
            Return True
        End Function

        Public Function StartEditingTable(Optional cBack As Object = Nothing) As Boolean
            Return True
        End Function

        Public Function StopEditingTable(Optional applyChanges As Boolean = True, Optional cBack As Object = Nothing) As Boolean
            Return StopEditingShapes(applyChanges)
        End Function

        Public Function EditInsertShape(shp As Shape, shapeIndex As Integer) As Boolean
            If shp Is Nothing Then Return False
            If shapeIndex < 0 OrElse shapeIndex > Shapes.Count Then shapeIndex = Shapes.Count
            Shapes.Insert(shapeIndex, shp)
            Rows.Insert(shapeIndex, Enumerable.Repeat(Of Object)(Nothing, Fields.Count).ToList())
            For k = 0 To Fields.Count - 1
                Rows(shapeIndex)(k) = DefaultValue(Fields(k))
            Next
            _sel.Insert(shapeIndex, False)
            _cat.Insert(shapeIndex, -1)
            Changed()
            Return True
        End Function

        Public Function EditAddShape(shp As Shape) As Integer
            If Not EditInsertShape(shp, Shapes.Count) Then Return -1
            Return Shapes.Count - 1
        End Function

        Public Function EditDeleteShape(shapeIndex As Integer) As Boolean
            If shapeIndex < 0 OrElse shapeIndex >= Shapes.Count Then Return False
            Shapes.RemoveAt(shapeIndex)
            Rows.RemoveAt(shapeIndex)
            _sel.RemoveAt(shapeIndex)
            _cat.RemoveAt(shapeIndex)
            Changed()
            Return True
        End Function

        Public Function EditClear() As Boolean
            Shapes.Clear()
            Rows.Clear()
            _sel.Clear()
            _cat.Clear()
            Changed()
            Return True
        End Function

        Public Function EditInsertField(newField As Field, fieldIndex As Integer, Optional cBack As Object = Nothing) As Boolean
            If newField Is Nothing Then Return False
            If fieldIndex < 0 OrElse fieldIndex > Fields.Count Then fieldIndex = Fields.Count
            Fields.Insert(fieldIndex, newField)
            For Each r In Rows
                r.Insert(fieldIndex, DefaultValue(newField))
            Next
            Changed()
            Return True
        End Function

        Public Function EditAddField(name As String, type As FieldType, precision As Integer, width As Integer) As Integer
            EditInsertField(New Field With {.Name = name, .Type = type, .Precision = precision, .Width = width}, Fields.Count)
            Return Fields.Count - 1
        End Function

        Public Function EditDeleteField(fieldIndex As Integer, Optional cBack As Object = Nothing) As Boolean
            If fieldIndex < 0 OrElse fieldIndex >= Fields.Count Then Return False
            Fields.RemoveAt(fieldIndex)
            For Each r In Rows
                r.RemoveAt(fieldIndex)
            Next
            Changed()
            Return True
        End Function

        Public Function EditCellValue(fieldIndex As Integer, shapeIndex As Integer, newVal As Object) As Boolean
            If fieldIndex < 0 OrElse fieldIndex >= Fields.Count OrElse shapeIndex < 0 OrElse shapeIndex >= Rows.Count Then Return False
            Dim v As Object
            Try
                v = ConvertValue(Fields(fieldIndex).Type, newVal)
            Catch ex As Exception
                Return False
            End Try
            Rows(shapeIndex)(fieldIndex) = v
            Changed()
            Return True
        End Function

        Friend Shared Function ConvertValue(type As FieldType, v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            Select Case type
                Case FieldType.INTEGER_FIELD
                    Return CInt(v)
                Case FieldType.DOUBLE_FIELD
                    Return CDbl(v)
                Case Else
                    Return CStr(v)
            End Select
        End Function

        Private Shared Function DefaultValue(f As Field) As Object
            If f.Type = FieldType.STRING_FIELD Then Return ""
            If f.Type = FieldType.INTEGER_FIELD Then Return 0
            Return 0.0
        End Function

        Public Function QuickPoints(shapeIndex As Integer, ByRef numPoints As Integer) As Double()
            Dim s = Shape(shapeIndex)
            If s Is Nothing Then numPoints = 0 : Return Nothing
            numPoints = s.numPoints
            Return s.Pts.SelectMany(Function(p) {p.x, p.y}).ToArray()
        End Function

        Public Function PointInShape(shapeIndex As Integer, x As Double, y As Double) As Boolean
            Dim s = Shape(shapeIndex)
            ' a point on the border is in the shape, as for SelectShapes and SelectByShapefile
            Dim pt As New Shape
            pt.Create(ShpfileType.SHP_POINT)
            pt.InsertPoint(New Point With {.x = x, .y = y}, 0)
            Return s IsNot Nothing AndAlso s.IsPolygon() AndAlso s.Intersects(pt)
        End Function

        ' ---- selection
        Protected Overrides Function GetSelected(index As Integer) As Boolean
            Return index >= 0 AndAlso index < _sel.Count AndAlso _sel(index)
        End Function
        Protected Overrides Sub SetSelected(index As Integer, value As Boolean)
            If index >= 0 AndAlso index < _sel.Count Then _sel(index) = value
        End Sub
        Public Shadows Sub set_ShapeSelected(index As Integer, value As Boolean)
            SetSelected(index, value)
        End Sub

        Public ReadOnly Property NumSelected As Integer Implements IShapefile.NumSelected
            Get
                Return _sel.Where(Function(b) b).Count()
            End Get
        End Property

        Public Sub SelectNone()
            For k = 0 To _sel.Count - 1
                _sel(k) = False
            Next
        End Sub

        Public Sub InvertSelection()
            For k = 0 To _sel.Count - 1
                _sel(k) = Not _sel(k)
            Next
        End Sub

        Public Function SelectShapes(boundBox As Extents, tolerance As Double, selectMode As SelectMode, ByRef result As Object) As Boolean
            Dim box As New Shape
            box.Create(ShpfileType.SHP_POLYGON)
            Dim x0 = boundBox.xMin - tolerance, x1 = boundBox.xMax + tolerance, y0 = boundBox.yMin - tolerance, y1 = boundBox.yMax + tolerance
            For Each c In {New Point With {.x = x0, .y = y0}, New Point With {.x = x0, .y = y1}, New Point With {.x = x1, .y = y1}, New Point With {.x = x1, .y = y0}, New Point With {.x = x0, .y = y0}}
                box.InsertPoint(c, box.numPoints)
            Next
            Dim found As New List(Of Integer)
            For k = 0 To Shapes.Count - 1
                Dim s = Shapes(k)
                If s.Pts.Count = 0 Then Continue For
                If selectMode = SelectMode.INCLUSION Then
                    If s.Pts.All(Function(p) p.x >= x0 AndAlso p.x <= x1 AndAlso p.y >= y0 AndAlso p.y <= y1) Then found.Add(k)
                ElseIf s.Intersects(box) Then
                    found.Add(k)
                End If
            Next
            result = found.ToArray()
            Return found.Count > 0
        End Function

        Public Function SelectByShapefile(sf As Shapefile, relation As tkSpatialRelation, selectedOnly As Boolean, ByRef result As Object, Optional cBack As Object = Nothing) As Boolean
            ' The relation argument is ignored, so a shape is found when it intersects any chosen
            ' shape of sf, while MapWinGIS tests the spatial relation it is given.
            Dim found As New List(Of Integer)
            For k = 0 To Shapes.Count - 1
                For j = 0 To sf.NumShapes - 1
                    If selectedOnly AndAlso Not sf.ShapeSelected(j) Then Continue For
                    If Shapes(k).Intersects(sf.Shapes(j)) Then found.Add(k) : Exit For
                Next
            Next
            result = found.ToArray()
            Return found.Count > 0
        End Function

        ' ---- categories
        Protected Overrides Function GetCategory(index As Integer) As Integer
            If index < 0 OrElse index >= _cat.Count Then Return -1
            If _catKey <> CategoryKey() Then ApplyCategories()
            Return _cat(index)
        End Function
        Protected Overrides Sub SetCategory(index As Integer, value As Integer)
            If _catKey <> CategoryKey() Then ApplyCategories()
            If index >= 0 AndAlso index < _cat.Count Then _cat(index) = value
        End Sub
        Public Shadows Function get_ShapeCategory(index As Integer) As Integer
            Return GetCategory(index)
        End Function
        Private ReadOnly Property IShapefile_ShapeCategory(shapeIndex As Integer) As Integer Implements IShapefile.ShapeCategory
            Get
                Return GetCategory(shapeIndex)
            End Get
        End Property

        Private Function CategoryKey() As String
            Return Categories.Version & "/" & _dataVersion
        End Function

        Friend Sub ApplyCategories()
            For k = 0 To _cat.Count - 1
                _cat(k) = -1
            Next
            If Categories.Count > 0 AndAlso Shapes.Count > 0 Then
                Dim dt = Expressions.BuildTable(Me)
                For c = 0 To Categories.Count - 1
                    For Each i In Expressions.Matching(dt, Categories(c).Expression)
                        If _cat(i) = -1 Then _cat(i) = c
                    Next
                Next
            End If
            _catKey = CategoryKey()
        End Sub

        Friend Sub Changed()
            _dataVersion += 1
        End Sub

        ' ---- derived shapefiles
        Public Function Clone() As Shapefile
            Dim sf As New Shapefile With {.ShapefileType = ShapefileType, .Encoding = Encoding}
            For Each f In Fields
                sf.EditInsertField(f.Clone(), sf.NumFields)
            Next
            Return sf
        End Function

        Private Sub CopyRecord(target As Shapefile, k As Integer, shp As Shape)
            Dim n = target.NumShapes
            target.EditInsertShape(shp, n)
            target.Rows(n) = New List(Of Object)(Rows(k))
            target._sel(n) = _sel(k)
        End Sub

        Public Function Sort(fieldIndex As Integer, ascending As Boolean) As Shapefile
            Dim order = Enumerable.Range(0, Shapes.Count)
            If fieldIndex >= 0 AndAlso fieldIndex < Fields.Count Then
                Dim cmp = Comparer(Of Object).Create(Function(a, b) Expressions.CompareValues(a, b))
                order = If(ascending, order.OrderBy(Function(i) Rows(i)(fieldIndex), cmp), order.OrderByDescending(Function(i) Rows(i)(fieldIndex), cmp))
            End If
            Dim sf = Clone()
            For Each k In order.ToList()
                CopyRecord(sf, k, Shapes(k))
            Next
            Return sf
        End Function

        Public Function ExplodeShapes(Optional selectedOnly As Boolean = False) As Shapefile
            Dim sf = Clone()
            For k = 0 To Shapes.Count - 1
                If selectedOnly AndAlso Not _sel(k) Then Continue For
                Dim s = Shapes(k)
                If s.IsPoint() Then
                    CopyRecord(sf, k, s.Copy())
                Else
                    For Each r In s.Rings()
                        Dim part As New Shape
                        part.Create(s.ShapeType)
                        part.Pts.AddRange(r.Select(Function(p) New Point With {.x = p.x, .y = p.y}))
                        CopyRecord(sf, k, part)
                    Next
                End If
            Next
            Return sf
        End Function
    End Class

    Public Class ShapefileClass
        Inherits Shapefile
    End Class
End Namespace
