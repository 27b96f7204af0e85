Imports System.IO
Imports MapWinGIS

''' <summary>
''' A small data set written as shapefiles: six images of the same five landmarks (each the
''' reference turned, scaled, moved and slightly bent), the reference points, the links of
''' image 1, an illustration, the images' locations and one geographic layer.
''' </summary>
Public Module Data
    ''' <summary>
    ''' The five reference landmarks are the corners of a 10 by 10 square, taken counter-clockwise
    ''' from the origin, plus an apex at (5, 14) above the square.
    ''' </summary>
    Public ReadOnly RefX As Double() = {0, 10, 10, 0, 5}
    Public ReadOnly RefY As Double() = {0, 0, 10, 10, 14}
    ''' <summary>
    ''' Loops here follow from this value, as do the counts the tests check (6 images, 30 points).
    ''' </summary>
    Public Const Images As Integer = 6

    ''' <summary>Landmark k of image i: the reference (RefX, RefY unless given) turned by 0.1·i, scaled by 1 + 0.05·i, moved by (3i, −2i), bent a little.</summary>
    Public Function ImagePoint(i As Integer, k As Integer, Optional rx As Double() = Nothing, Optional ry As Double() = Nothing) As Double()
        ' The bend comes from Mod, so the data are the same on every run: x moves by 0.3 times a
        ' value from −2 to 2, and y by 0.2 times a value from −3 to 3. For i = 1, k = 0: a = 0.1,
        ' s = 1.05, bx = 0.3·(7 mod 5 − 2) = 0 and by = 0.2·(3 mod 7 − 3) = 0, giving the point
        ' (3, −2).
        Dim a As Double = 0.1 * i, s As Double = 1 + 0.05 * i
        Dim bx As Double = If(rx, RefX)(k) + 0.3 * ((i * 7 + k * 3) Mod 5 - 2)
        Dim by As Double = If(ry, RefY)(k) + 0.2 * ((i * 3 + k * 5) Mod 7 - 3)
        ' The bent point is turned by a, then scaled by s, then moved by (3i, −2i).
        Return {s * (Math.Cos(a) * bx - Math.Sin(a) * by) + 3 * i, s * (Math.Sin(a) * bx + Math.Cos(a) * by) - 2 * i}
    End Function

    ''' <summary>
    ''' Builds a shapefile in memory (empty file name) whose fields follow the order of the
    ''' arguments. A name ending in ':s' gives a string field and any other name an integer field;
    ''' the suffix is cut off the name.
    ''' </summary>
    Private Function Layer(type As ShpfileType, ParamArray fields As String()) As Shapefile
        Dim sf As New Shapefile
        sf.CreateNew("", type)
        For f As Integer = 0 To fields.Length - 1
            Dim fd As New Field
            fd.Name = fields(f).Split(":"c)(0)
            fd.Type = If(fields(f).EndsWith(":s"), FieldType.STRING_FIELD, FieldType.INTEGER_FIELD)
            fd.Width = 10
            sf.EditInsertField(fd, f)
        Next
        Return sf
    End Function

    ''' <summary>
    ''' xy holds x, y pairs in drawing order; callers close a polygon's ring by repeating its first
    ''' point. The shape is appended after the last one, and values fill fields 0, 1, ... in order.
    ''' </summary>
    Private Sub Add(sf As Shapefile, type As ShpfileType, xy As Double(), ParamArray values As Object())
        Dim shp As New Shape
        shp.Create(type)
        For p As Integer = 0 To xy.Length - 2 Step 2
            Dim pt As New MapWinGIS.Point
            pt.x = xy(p)
            pt.y = xy(p + 1)
            shp.InsertPoint(pt, shp.numPoints)
        Next
        Dim n As Integer = sf.NumShapes
        sf.EditInsertShape(shp, n)
        For f As Integer = 0 To values.Length - 1
            sf.EditCellValue(f, n, values(f))
        Next
    End Sub

    ''' <summary>Writes the data set into a new folder and returns it.</summary>
    Public Function Write() As String
        ' Each call writes into a new folder under the temp path, named with eight hex digits of a
        ' new GUID, so runs share no files.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "mapmorphy-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        Dim pts As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_pt", "Code_img")
        ' points.shp is ordered image by image, then landmark by landmark: shape 5·(i − 1) + k is
        ' landmark k + 1 of image i, with Code_pt k + 1 and Code_img i.
        For i As Integer = 1 To Images
            For k As Integer = 0 To 4
                Add(pts, ShpfileType.SHP_POINT, ImagePoint(i, k), k + 1, i)
            Next
        Next
        pts.SaveAs(Path.Combine(dir, "points.shp"))
        ' image1.shp repeats the first five shapes of points.shp.
        Dim pts1 As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_pt", "Code_img")
        For k As Integer = 0 To 4
            Add(pts1, ShpfileType.SHP_POINT, ImagePoint(1, k), k + 1, 1)
        Next
        pts1.SaveAs(Path.Combine(dir, "image1.shp"))
        Dim ref As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_pt")
        For k As Integer = 0 To 4
            Add(ref, ShpfileType.SHP_POINT, {RefX(k), RefY(k)}, k + 1)
        Next
        ref.SaveAs(Path.Combine(dir, "reference.shp"))
        Dim links As Shapefile = Layer(ShpfileType.SHP_POLYLINE, "Code")
        ' One polyline passes through landmarks 1, 2 and 3 of image 1; their three coordinate
        ' pairs are joined into six numbers.
        Add(links, ShpfileType.SHP_POLYLINE, ImagePoint(1, 0).Concat(ImagePoint(1, 1)).Concat(ImagePoint(1, 2)).ToArray(), 1)
        links.SaveAs(Path.Combine(dir, "links.shp"))
        Dim ill As Shapefile = Layer(ShpfileType.SHP_POLYGON, "Code")
        Add(ill, ShpfileType.SHP_POLYGON, {1, 1, 1, 9, 9, 9, 9, 1, 1, 1}, 1)
        ill.SaveAs(Path.Combine(dir, "contour.shp"))
        Dim loc As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_img")
        For i As Integer = 1 To Images
            ' Image i stands at (100 + 10·(i mod 3), 200 + 10·(i \ 3)): image 1 at (110, 200),
            ' image 3 at (100, 210), image 6 at (100, 220). The six locations are distinct and
            ' span 100–120 by 200–220.
            Add(loc, ShpfileType.SHP_POINT, {100 + 10 * (i Mod 3), 200 + 10 * (i \ 3)}, i)
        Next
        loc.SaveAs(Path.Combine(dir, "locations.shp"))
        Dim zones As Shapefile = Layer(ShpfileType.SHP_POLYGON, "Zone")
        ' The zone spans 95–125 by 195–225 and so encloses all six locations.
        Add(zones, ShpfileType.SHP_POLYGON, {95, 195, 95, 225, 125, 225, 125, 195, 95, 195}, 1)
        zones.SaveAs(Path.Combine(dir, "zones.shp"))
        Dim tracks As Shapefile = Layer(ShpfileType.SHP_POLYLINE, "Code")
        Dim parcels As Shapefile = Layer(ShpfileType.SHP_POLYGON, "Surf")
        For k As Integer = 1 To 4
            ' For k = 1 to 4, track k runs from (0, 3k) to (10, 3k + 1), and parcel k is the 2 by
            ' 2 square starting at x = 3k with Surf 10k. For k = 1 that is x 3 to 5 and Surf 10.
            Add(tracks, ShpfileType.SHP_POLYLINE, {0, 3 * k, 10, 3 * k + 1}, k)
            Add(parcels, ShpfileType.SHP_POLYGON, {3 * k, 0, 3 * k, 2, 3 * k + 2, 2, 3 * k + 2, 0, 3 * k, 0}, 10 * k)
        Next
        tracks.SaveAs(Path.Combine(dir, "tracks.shp"))
        parcels.SaveAs(Path.Combine(dir, "parcels.shp"))
        Return dir
    End Function

    ''' <summary>The landmarks of image 1 alone (a type-1 project compares one image), written into a data folder.</summary>
    Public Function WriteOneImage(dir As String) As String
        ' Writes the same five shapes as image1.shp in Write and replaces any image1.shp already
        ' in dir.
        Dim pts As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_pt", "Code_img")
        For k As Integer = 0 To 4
            Add(pts, ShpfileType.SHP_POINT, ImagePoint(1, k), k + 1, 1)
        Next
        pts.SaveAs(Path.Combine(dir, "image1.shp"))
        Return Path.Combine(dir, "image1.shp")
    End Function

    ''' <summary>The same six images with a sixth landmark (12, 6), and its reference: points6.shp and reference6.shp in a data folder.</summary>
    Public Sub WriteSixLandmarks(dir As String)
        ' The sixth landmark is appended to copies, so RefX and RefY keep five points. ImagePoint
        ' bends and moves the new landmark by the same rule as the others.
        Dim rx As Double() = RefX.Concat({12.0}).ToArray(), ry As Double() = RefY.Concat({6.0}).ToArray()
        Dim pts As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_pt", "Code_img")
        For i As Integer = 1 To Images
            For k As Integer = 0 To 5
                Add(pts, ShpfileType.SHP_POINT, ImagePoint(i, k, rx, ry), k + 1, i)
            Next
        Next
        pts.SaveAs(Path.Combine(dir, "points6.shp"))
        Dim ref As Shapefile = Layer(ShpfileType.SHP_POINT, "Code_pt")
        For k As Integer = 0 To 5
            Add(ref, ShpfileType.SHP_POINT, {rx(k), ry(k)}, k + 1)
        Next
        ref.SaveAs(Path.Combine(dir, "reference6.shp"))
    End Sub
End Module
