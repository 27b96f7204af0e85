' For every ordered pair of point blocks, this code compares two distances and plots one against
' the other on AxMap1. The first distance is the sum of point-to-point distances between the two
' blocks' adjusted coordinates in tab10_acp. The second is the distance between the matching shape
' centres in sfACP_P. All the work runs in the Load handler: two passes fill tabclassement row by
' row in the same i-then-k order, each row becomes a point, and three shapefiles (points, axes,
' two regression lines) are rewritten in the project's test folder and added as map layers. The
' Pearson correlation of the two distances goes to Label4, and the other handlers only close the
' form or drive the map's zoom and cursor mode.
Imports System.Math
Imports MapWinGIS

Public Class Test_espacetangent
    Private Sub Test_espacetangent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        Me.Text = "Coordonnées ajustées vs coordonnées ACP"
        SplitContainer1.IsSplitterFixed = True
        SplitContainer1.FixedPanel = FixedPanel.Panel2
        SplitContainer1.Panel2MinSize = 50
        ' sfag_P is read as ratio blocks of nbpt entries each, and compteur = ratio² counts the
        ' ordered block pairs, self-pairs included; for example, 30 entries of 10 points give
        ' ratio 3 and 9 pairs.
        Dim nbpt As Long, nbACP As Long
        Dim ratio As Double, compteur As Double
        nbpt = sfpb.NumShapes
        nbACP = sfag_P.NumShapes
        ratio = nbACP / nbpt
        compteur = ratio * ratio
        ' Each row holds the pair label, the summed adjusted distance and the centre distance, all
        ' stored as strings; the extra row at index compteur stays empty.
        Dim tabclassement(0 To CInt(compteur), 0 To 2) As String
        Dim p As Long
        Dim position_ref As Long
        Dim position_sec As Long
        Dim d As Double
        Dim distAdd As Double
        Dim nbclassement As Long
        nbclassement = 0
        position_ref = 0
        position_sec = 0
        p = 0
        Dim tab_ligne() As String
        ' Block i starts at position_ref and block k at position_sec; nbclassement stays 0 here,
        ' so it adds nothing to either offset.
        For i As Double = 0 To ratio - 1
            nbclassement = 0
            position_sec = 0
            For k As Double = 0 To ratio - 1
                ' The label joins the row-0 value of the first entry of each block, and later
                ' becomes the ID_images attribute of the point.
                tabclassement(p, 0) = tab10_acp(0, (position_ref)).ToString & "<->" & tab10_acp(0, (nbclassement + position_sec)).ToString
                Dim pointref As Long
                Dim pointsec As Long
                pointref = position_ref
                pointsec = nbclassement + position_sec
                distAdd = 0
                ' Rows 2 and 3 are used as x and y, and the j-th point of one block is paired with
                ' the j-th point of the other; with blocks starting at 0 and 10, entries 0..9 are
                ' matched with 10..19.
                For j As Long = 0 To nbpt - 1
                    d = Sqrt((tab10_acp(2, pointref) - tab10_acp(2, pointsec)) ^ 2 + (tab10_acp(3, pointref) - tab10_acp(3, pointsec)) ^ 2)
                    pointref += 1
                    pointsec += 1
                    distAdd = distAdd + d
                Next
                tabclassement(p, 1) = distAdd
                p = p + 1
                ' Moving one block length forward selects the next k block, and the outer loop
                ' does the same for the i block.
                position_sec = position_sec + nbpt
            Next
            position_ref = position_ref + nbpt
        Next
        ' The second pass walks the pairs in the same i-outer, k-inner order, so row p lines up
        ' with the first pass and shape i of sfACP_P is matched to block i.
        p = 0
        For i As Double = 0 To ratio - 1
            Dim shpref As New Shape
            shpref = sfACP_P.Shape(i)
            For k As Double = 0 To ratio - 1
                Dim shpsec As New Shape
                shpsec = sfACP_P.Shape(k)
                d = Sqrt((shpref.Center.x - shpsec.Center.x) ^ 2 + (shpref.Center.y - shpsec.Center.y) ^ 2)
                tabclassement(p, 2) = d
                p = p + 1
            Next
        Next
        ' Each row becomes a point string with prefix 1: x is the summed adjusted distance and y
        ' is the centre distance, written back out from their stored text.
        ReDim tab_ligne(0 To CInt(compteur))
        For i As Double = 0 To compteur - 1 Step 1
            tab_ligne(i) = "1;" & tabclassement(i, 1) & "|" & tabclassement(i, 2) & "|"
        Next

        'Create Shapefile obtenu avec l'ACP
        outputpath = PathPROJET & If(LN = "FR", "\Test ACP\", "\PCA test\") & "test"
        Dim filenamepoint As String = outputpath & "_pt.shp"
        Dim filenamepoint_dbf As String = outputpath & "_pt.dbf"
        Dim filenamepoint_shx As String = outputpath & "_pt.shx"
        Dim filenamepoint_mwsr As String = outputpath & "_pt.mwd"
        Dim filenamepoint_mwx As String = outputpath & "_pt.mwx"
        Dim filenamepoint_prj As String = outputpath & "_pt.prj"
        ' The layer is closed first so it no longer holds the files from a previous run, and then
        ' all six sidecar files are deleted before CreateNew rebuilds the shapefile.
        TestACP_P.Close()
        If System.IO.File.Exists(filenamepoint) Then
            System.IO.File.Delete(filenamepoint)
        End If
        If System.IO.File.Exists(filenamepoint_dbf) Then
            System.IO.File.Delete(filenamepoint_dbf)
        End If
        If System.IO.File.Exists(filenamepoint_shx) Then
            System.IO.File.Delete(filenamepoint_shx)
        End If
        If System.IO.File.Exists(filenamepoint_mwsr) Then
            System.IO.File.Delete(filenamepoint_mwsr)
        End If
        If System.IO.File.Exists(filenamepoint_mwx) Then
            System.IO.File.Delete(filenamepoint_mwx)
        End If
        If System.IO.File.Exists(filenamepoint_prj) Then
            System.IO.File.Delete(filenamepoint_prj)
        End If
        TestACP_P.CreateNew(filenamepoint, ShpfileType.SHP_POINT)
        TestACP_P.StartEditingShapes(True)
        TestACP_P.StartEditingTable()
        Dim FieldID As New Field
        Dim iFieldID As Integer
        FieldID.Name = "ID_images"
        FieldID.Type = FieldType.STRING_FIELD
        TestACP_P.EditInsertField(FieldID, iFieldID)

        ' Shape v is inserted at index v and its field-0 cell (ID_images) gets the pair label, so
        ' each attribute row matches its point.
        For v As Double = 0 To compteur - 1
            Dim shp0 As New Shape
            shp0.ShapeType = ShpfileType.SHP_POINT
            shp0.CreateFromString(tab_ligne(v))
            TestACP_P.EditInsertShape(shp0, v)
            TestACP_P.EditCellValue(0, v, tabclassement(v, 0))
        Next
        TestACP_P.StopEditingTable()
        TestACP_P.StopEditingShapes()
        TestACP_P.SaveAs(filenamepoint)
        AxMap1.AddLayer(TestACP_P, True)
        AxMap1.ZoomToMaxExtents()
        'Fin Create Shapefile Acp

        'Début Variable pour droite x
        Dim distmaxCoordREF As Decimal = -99999999999999999D
        ' Each maximum is taken per column and later sets the length of an axis; the string cells
        ' are converted to Decimal for the comparison, and the very low starting value is replaced
        ' by the first row.
        Dim distmaxCoordOBS As Decimal = -99999999999999999D
        For o As Double = 0 To compteur - 1 Step 1
            If tabclassement(o, 1) > (distmaxCoordREF) Then
                distmaxCoordREF = tabclassement(o, 1)
            End If
            If tabclassement(o, 2) > (distmaxCoordOBS) Then
                distmaxCoordOBS = tabclassement(o, 2)
            End If
        Next
        'Ajout Axes en Y et en X'
        Dim shpaxex As New Shape
        Dim shpaxey As New Shape
        outputpath = PathPROJET & If(LN = "FR", "\Test ACP\", "\PCA test\") & "test"
        filenamepoint = outputpath & "_Axes.shp"
        filenamepoint_dbf = outputpath & "_Axes.dbf"
        filenamepoint_shx = outputpath & "_Axes.shx"
        filenamepoint_mwsr = outputpath & "_Axes.mwd"
        filenamepoint_mwx = outputpath & "_Axes.mwx"
        filenamepoint_prj = outputpath & "_Axes.prj"
        axestest.Close()
        If System.IO.File.Exists(filenamepoint) Then
            System.IO.File.Delete(filenamepoint)
        End If
        If System.IO.File.Exists(filenamepoint_dbf) Then
            System.IO.File.Delete(filenamepoint_dbf)
        End If
        If System.IO.File.Exists(filenamepoint_shx) Then
            System.IO.File.Delete(filenamepoint_shx)
        End If
        If System.IO.File.Exists(filenamepoint_mwsr) Then
            System.IO.File.Delete(filenamepoint_mwsr)
        End If
        If System.IO.File.Exists(filenamepoint_mwx) Then
            System.IO.File.Delete(filenamepoint_mwx)
        End If
        If System.IO.File.Exists(filenamepoint_prj) Then
            System.IO.File.Delete(filenamepoint_prj)
        End If

        axestest.CreateNew(filenamepoint, ShpfileType.SHP_POLYLINE)
        axestest.StartEditingShapes(True)
        axestest.StartEditingTable()
        Dim FieldIDaxe As New Field
        FieldIDaxe.Name = "ID"
        FieldIDaxe.Type = FieldType.INTEGER_FIELD
        Dim iFieldIDaxe As Integer
        axestest.EditInsertField(FieldIDaxe, iFieldIDaxe)

        Dim ilig As Integer
        ilig = 0
        Dim strlig As String
        ' The first polyline runs from the origin to (maxX, 0) and the second from the origin to
        ' (0, maxY), so the axes span exactly the plotted range.
        strlig = "3;0;0|0|" & distmaxCoordREF.ToString & "|0|"
        shpaxex.CreateFromString(strlig)
        axestest.EditInsertShape(shpaxex, ilig)

        strlig = "3;0;0|0|0|" & distmaxCoordOBS.ToString & "|"
        shpaxey.CreateFromString(strlig)
        axestest.EditInsertShape(shpaxey, 1)

        axestest.StopEditingShapes()
        axestest.StopEditingTable()
        axestest.SaveAs(filenamepoint)
        AxMap1.AddLayer(axestest, True)
        AxMap1.ZoomToMaxExtents()
        'Fin Ajout Axes'
        'Début Ajout Droite de regression linéaire
        Dim sommeX, sommeY, moyX, moyy, moyX2, moyy2, sigmaxy As Double
        sommeX = 0
        sommeY = 0
        ' Both means divide by compteur; with zero pairs the Double division gives NaN, which then
        ' flows into every later result.
        For i As Double = 0 To compteur - 1
            sommeX = sommeX + tabclassement(i, 1)
            sommeY = sommeY + tabclassement(i, 2)
        Next
        moyX = sommeX / compteur
        moyy = sommeY / compteur
        ' sigmaxy, moyX2 and moyy2 start at 0, as unassigned Double locals do. They collect the
        ' population covariance and variances, divided by compteur rather than compteur−1.
        For i As Double = 0 To compteur - 1
            sigmaxy = sigmaxy + ((tabclassement(i, 1) - moyX) * (tabclassement(i, 2) - moyy))
            moyX2 = moyX2 + (tabclassement(i, 1) - moyX) ^ 2
            moyy2 = moyy2 + (tabclassement(i, 2) - moyy) ^ 2
        Next
        sigmaxy = sigmaxy / compteur
        moyX2 = moyX2 / compteur
        moyy2 = moyy2 / compteur
        ' ay and by regress y on x, while ax and bx regress x on y. For points (1,2) and (3,6),
        ' the means are 2 and 4, the covariance is 2 and the variances are 1 and 4, giving ay=2,
        ' by=0, ax=0.5 and bx=0.
        Dim ay, by As Double
        ay = sigmaxy / moyX2
        by = moyy - (ay * moyX)
        Dim ax, bx As Double
        ax = sigmaxy / moyy2
        bx = moyX - (ax * moyy)

        ' The y-on-x line runs from x=0 to x=maxX, with y taken from ay and by. The x-on-y line
        ' runs from y=0 to y=maxY, with x taken from ax and bx, so both lines stay within the
        ' axes.
        Dim pt0x, pt0y, pt1x, pt1y, pt0xj, pt0yj, pt1xj, pt1yj As Double
        pt0x = 0
        pt0xj = by
        pt1x = distmaxCoordREF
        pt1xj = ay * distmaxCoordREF + by

        pt0yj = 0
        pt0y = bx
        pt1yj = distmaxCoordOBS
        pt1y = ax * distmaxCoordOBS + bx

        'Ajout Droites de Regression en Y et en X'
        Dim shpDroitx As New Shape
        Dim shpDroity As New Shape
        outputpath = PathPROJET & If(LN = "FR", "\Test ACP\", "\PCA test\") & "test"
        filenamepoint = outputpath & "_Reg.shp"
        filenamepoint_dbf = outputpath & "_Reg.dbf"
        filenamepoint_shx = outputpath & "_Reg.shx"
        filenamepoint_mwsr = outputpath & "_Reg.mwd"
        filenamepoint_mwx = outputpath & "_Reg.mwx"
        filenamepoint_prj = outputpath & "_Reg.prj"
        Droitreg.Close()
        If System.IO.File.Exists(filenamepoint) Then
            System.IO.File.Delete(filenamepoint)
        End If
        If System.IO.File.Exists(filenamepoint_dbf) Then
            System.IO.File.Delete(filenamepoint_dbf)
        End If
        If System.IO.File.Exists(filenamepoint_shx) Then
            System.IO.File.Delete(filenamepoint_shx)
        End If
        If System.IO.File.Exists(filenamepoint_mwsr) Then
            System.IO.File.Delete(filenamepoint_mwsr)
        End If
        If System.IO.File.Exists(filenamepoint_mwx) Then
            System.IO.File.Delete(filenamepoint_mwx)
        End If
        If System.IO.File.Exists(filenamepoint_prj) Then
            System.IO.File.Delete(filenamepoint_prj)
        End If

        Droitreg.CreateNew(filenamepoint, ShpfileType.SHP_POLYLINE)
        Droitreg.StartEditingShapes(True)
        Droitreg.StartEditingTable()
        Dim FieldIDdroit As New Field
        FieldIDdroit.Name = "ID"
        FieldIDdroit.Type = FieldType.INTEGER_FIELD
        Dim iFieldIDdroit As Integer
        Droitreg.EditInsertField(FieldIDdroit, iFieldIDdroit)

        Dim ilig1 As Integer
        Dim ilig2 As Integer
        ilig1 = 0
        ilig2 = 1
        Dim strlig1, strlig2 As String
        ' Same polyline string layout as the axes: the start point's x|y followed by the end
        ' point's x|y.
        strlig1 = "3;0;" & pt0x.ToString & "|" & pt0xj.ToString & "|" & pt1x.ToString & "|" & pt1xj.ToString & "|"
        shpDroitx.CreateFromString(strlig1)
        Droitreg.EditInsertShape(shpDroitx, ilig1)

        strlig2 = "3;0;" & pt0y.ToString & "|" & pt0yj.ToString & "|" & pt1y.ToString & "|" & pt1yj.ToString & "|"
        shpDroity.CreateFromString(strlig2)
        Droitreg.EditInsertShape(shpDroity, ilig2)

        Droitreg.StopEditingShapes()
        Droitreg.StopEditingTable()
        Droitreg.SaveAs(filenamepoint)
        AxMap1.AddLayer(Droitreg, True)
        AxMap1.ZoomToMaxExtents()
        'Fin Ajout Droite'
        'Calcul Corrélation 
        Dim corr As Double
        ' The Pearson coefficient lies in [−1, 1]; for the example above it is 2/(1·2) = 1. If
        ' either variance is 0, the Double division yields NaN or infinity instead of throwing,
        ' and that text is what Label4 shows.
        corr = sigmaxy / (Sqrt(moyX2) * Sqrt(moyy2))
        Label4.Text = corr.ToString
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' ZoomIn and ZoomOut are each given a factor of 0.5 to scale the current view.
        AxMap1.ZoomIn(0.5)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        AxMap1.ZoomOut(0.5)
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Fits the view to the visible layers, which include the three layers added on load.
        AxMap1.ZoomToMaxVisibleExtents()
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' Switches the mouse to panning until another cursor mode is chosen.
        AxMap1.CursorMode = tkCursorMode.cmPan
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        AxMap1.CursorMode = tkCursorMode.cmZoomIn
    End Sub

    Private Sub SplitContainer1_Panel1_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub

    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

    End Sub
End Class
