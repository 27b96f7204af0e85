' Stand-in for MapWinGeoProc (Interpolation.IDW) and MapWindow.Interfaces (IMapWin, ToolbarButton declarations).
Imports System.Globalization
Imports System.IO

Namespace MapWinGeoProc
    Public Class Interpolation
        ' Inverse distance weighting (power 2, all points) of a point shapefile field into an ESRI ASCII grid.
        Public Shared Function IDW(PointSFPath As String, FieldIndex As Integer, OutputGridPath As String, CellSizeX As Double, CellSizeY As Double) As Boolean
            Dim sf As New MapWinGIS.Shapefile
            If Not sf.Open(PointSFPath) Then Return False
            Dim xs As New List(Of Double), ys As New List(Of Double), vs As New List(Of Double)
            For i As Integer = 0 To sf.NumShapes - 1
                Dim p As MapWinGIS.Point = sf.Shape(i).Point(0)
                xs.Add(p.x)
                ys.Add(p.y)
                vs.Add(CDbl(sf.CellValue(FieldIndex, i)))
            Next
            sf.Close()
            If xs.Count = 0 OrElse CellSizeX <= 0 OrElse CellSizeY <= 0 Then Return False

            Dim xMin As Double = xs.Min(), yMin As Double = ys.Min()
            Dim nCols As Integer = Math.Max(1, CInt(Math.Ceiling((xs.Max() - xMin) / CellSizeX)))
            Dim nRows As Integer = Math.Max(1, CInt(Math.Ceiling((ys.Max() - yMin) / CellSizeY)))
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Using w As New StreamWriter(OutputGridPath)
                w.WriteLine("ncols " & nCols)
                w.WriteLine("nrows " & nRows)
                w.WriteLine("xllcorner " & xMin.ToString("R", inv))
                w.WriteLine("yllcorner " & yMin.ToString("R", inv))
                If CellSizeX = CellSizeY Then
                    w.WriteLine("cellsize " & CellSizeX.ToString("R", inv))
                Else
                    w.WriteLine("dx " & CellSizeX.ToString("R", inv))
                    w.WriteLine("dy " & CellSizeY.ToString("R", inv))
                End If
                w.WriteLine("NODATA_value -9999")
                For r As Integer = 0 To nRows - 1
                    Dim cy As Double = yMin + (nRows - r - 0.5) * CellSizeY
                    Dim row(nCols - 1) As String
                    For c As Integer = 0 To nCols - 1
                        Dim cx As Double = xMin + (c + 0.5) * CellSizeX
                        Dim sumW As Double = 0, sumWV As Double = 0, value As Double = Double.NaN
                        For k As Integer = 0 To xs.Count - 1
                            Dim d2 As Double = (xs(k) - cx) ^ 2 + (ys(k) - cy) ^ 2
                            If d2 = 0 Then value = vs(k) : Exit For
                            sumW += 1 / d2
                            sumWV += vs(k) / d2
                        Next
                        If Double.IsNaN(value) Then value = sumWV / sumW
                        row(c) = value.ToString("R", inv)
                    Next
                    w.WriteLine(String.Join(" ", row))
                Next
            End Using
            Return True
        End Function
    End Class
End Namespace

Namespace MapWindow.Interfaces
    ''' <summary>
    ''' Empty here. MapWindow's IMapWin declares the members through which a plugin reaches the
    ''' application, so nothing can be called through it in this stub.
    ''' </summary>
    Public Interface IMapWin
    End Interface
    Public Class ToolbarButton
    End Class
End Namespace
