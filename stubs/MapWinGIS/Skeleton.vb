Namespace MapWinGIS
    ' CONTRACT between the data classes and the map control: these signatures stay.
    Public Class Shapefile
        Public ReadOnly Property NumShapes As Integer
        Public ReadOnly Property Shape(index As Integer) As Shape
            Get
                Return Nothing
            End Get
        End Property
        Public Property ShapefileType As ShpfileType
        Public Property ShapeSelected(index As Integer) As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
            End Set
        End Property
        Public Property ShapeCategory(index As Integer) As Integer
            Get
                Return -1
            End Get
            Set(value As Integer)
            End Set
        End Property
        Public Property DefaultDrawingOptions As New ShapeDrawingOptions
        Public Property SelectionDrawingOptions As New ShapeDrawingOptions
        Public ReadOnly Property Categories As New ShapefileCategories
        Public ReadOnly Property Extents As New Extents
        Public ReadOnly Property Filename As String
    End Class
    Public Class ShapefileClass
        Inherits Shapefile
    End Class
    Public Class Shape
        Public ReadOnly Property numPoints As Integer
        Public ReadOnly Property NumParts As Integer
        Public Property Point(index As Integer) As Point
            Get
                Return Nothing
            End Get
            Set(value As Point)
            End Set
        End Property
        Public Property Part(index As Integer) As Integer
            Get
                Return 0
            End Get
            Set(value As Integer)
            End Set
        End Property
        Public Property ShapeType As ShpfileType
        Public ReadOnly Property Extents As New Extents
    End Class
    Public Class ShapeClass
        Inherits Shape
    End Class
    Public Class Point
        Public Property x As Double
        Public Property y As Double
    End Class
    Public Class Field
    End Class
    Public Class FieldClass
        Inherits Field
    End Class
    Public Class Extents
        Public ReadOnly Property xMin As Double
        Public ReadOnly Property yMin As Double
        Public ReadOnly Property xMax As Double
        Public ReadOnly Property yMax As Double
        Public Sub SetBounds(xMin As Double, yMin As Double, zMin As Double, xMax As Double, yMax As Double, zMax As Double)
        End Sub
    End Class
    Public Class Table
    End Class
    Public Class Grid
    End Class
    Public Class Image
        ' the picture to paint and where (not called by the program: for the map control)
        Friend Property Picture As System.Drawing.Bitmap
        Public ReadOnly Property Extents As New Extents
    End Class
    Public Class ShapefileCategories
        Public ReadOnly Property Count As Integer
        Default Public ReadOnly Property Item(index As Integer) As ShapefileCategory
            Get
                Return Nothing
            End Get
        End Property
    End Class
    Public Class ShapefileCategory
        Public Property DrawingOptions As New ShapeDrawingOptions
        Public Property Expression As String
        Public Property Name As String
    End Class
    ' Colours are OLE colours (red in the low byte), as ColorTranslator.ToWin32 gives them.
    Public Class ShapeDrawingOptions
        Public Property FillColor As UInteger
        Public Property LineColor As UInteger
        Public Property LineWidth As Single = 1
        Public Property PointSize As Single = 8
        Public Property FillVisible As Boolean = True
        Public Property LineVisible As Boolean = True
        Public Property Visible As Boolean = True
        Public Property PointShape As tkPointShapeType
        Public Property FillTransparency As Single = 255
        Public Property LineStipple As tkDashStyle
    End Class
    Public Class ColorScheme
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
    Public Class Labels
    End Class
End Namespace
