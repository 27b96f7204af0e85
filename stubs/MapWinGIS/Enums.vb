' Stand-in for the enumerations of MapWinGIS (the COM GIS library, not to be had here):
' only the names that the program uses.
Namespace MapWinGIS
    Public Enum ShpfileType
        SHP_NULLSHAPE = 0
        SHP_POINT = 1
        SHP_POLYLINE = 3
        SHP_POLYGON = 5
        SHP_MULTIPOINT = 8
        SHP_POINTZ = 11
        SHP_POLYLINEZ = 13
        SHP_POLYGONZ = 15
        SHP_MULTIPOINTZ = 18
        SHP_POINTM = 21
        SHP_POLYLINEM = 23
        SHP_POLYGONM = 25
        SHP_MULTIPOINTM = 28
    End Enum
    Public Enum FieldType
        STRING_FIELD = 0
        INTEGER_FIELD = 1
        DOUBLE_FIELD = 2
    End Enum
    Public Enum SelectMode
        INTERSECTION = 0
        INCLUSION = 1
    End Enum
    Public Enum tkPointShapeType
        ptShapeRegular = 0
        ptShapeCross = 1
        ptShapeStar = 2
        ptShapeCircle = 3
        ptShapeArrow = 4
        ptShapeRing = 5
        ptShapeDiamond = 6
        ptShapeEllipse = 7
    End Enum
    Public Enum ImageType
        USE_FILE_EXTENSION = -1
    End Enum
    Public Enum tkDefaultPointSymbol
        dpsSquare = 0
        dpsCircle = 1
        dpsDiamond = 2
        dpsTriangleUp = 3
        dpsTriangleDown = 4
        dpsTriangleLeft = 5
        dpsTriangleRight = 6
        dpsCross = 7
        dpsXCross = 8
        dpsStar = 9
        dpsPentagon = 10
        dpsArrowUp = 11
        dpsArrowDown = 12
        dpsArrowLeft = 13
        dpsArrowRight = 14
        dpsAsterisk = 15
    End Enum
    Public Enum tkDashStyle
        dsSolid = 0
        dsDash = 1
        dsDot = 2
        dsDashDot = 3
        dsDashDotDot = 4
    End Enum
    Public Enum tkCursorMode
        cmZoomIn = 0
        cmZoomOut = 1
        cmPan = 2
        cmSelection = 3
        cmNone = 4
    End Enum
    Public Enum tkCursor
        crsrMapDefault = 0
        crsrCross = 3
    End Enum
    Public Enum tkDrawReferenceList
        dlScreenReferencedList = 0
        dlSpatiallyReferencedList = 1
    End Enum
    Public Enum tkClassificationType
        ctNaturalBreaks = 0
        ctUniqueValues = 1
        ctEqualIntervals = 2
        ctEqualCount = 3
    End Enum
    Public Enum tkColorSchemeType
        ctSchemeRandom = 0
        ctSchemeGraduated = 1
    End Enum
    Public Enum tkCollisionMode
        AllowCollisions = 0
        GlobalList = 1
    End Enum
    Public Enum tkSelectionAppearance
        saSelectionColor = 0
        saDrawingOptions = 1
    End Enum
    Public Enum tkHJustification
        hjLeft = 0
        hjNone = 3
    End Enum
    Public Enum tkGradientType
        gtLinear = 0
    End Enum
    Public Enum tkPointSymbolType
        ptSymbolStandard = 0
    End Enum
    Public Enum tkFillType
        ftStandard = 0
    End Enum
    Public Enum tkSpatialRelation
        srIntersects = 0
    End Enum
    Public Enum tkLineStipple
        lsNone = 0
    End Enum
    Public Enum tkFillStipple
        fsNone = 0
    End Enum
End Namespace
