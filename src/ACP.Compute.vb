' Runs the whole principal component analysis behind Button1 and turns its results into a text
' report, a grid view, a chart and a set of map layers on AxMap2. Landmark rows in
' ModuleACP.tab10_acp are sorted by code inside each image block. They become residuals from a
' consensus mean or from an external reference, and are summarised in a covariance matrix whose
' components are found by power iteration with deflation. Image scores on the two factors picked
' in ComboBox1 and ComboBox2 become a point layer, optionally grouped by Accord k-means with one
' convex hull per cluster. For the four ends of the two axes, the reference shape is pushed along
' the chosen eigenvectors, and a radial interpolation solved by Gaussian elimination deforms a
' reference grid, background drawings and landmark links, which are then scaled and placed beyond
' each axis end. Every step reads or writes arrays and shapefile objects held in Module1, Module2
' and ModuleACP, so the steps must keep the order written.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports MapWinGIS

Partial Public Class ACP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects tab10_acp to hold one column per landmark point with row 1 the landmark code, row 2
    ''' x and row 3 y, grouped in blocks of Module2.sfpb.NumShapes points per image (n below), with
    ''' Module2.sfp.NumShapes points in all. It also expects tab1b_acp to hold the reference with
    ''' row 0 the code and rows 2 and 3 the coordinates. Both tables hold numbers as text.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The report is built by concatenation and only written to disk after every edit to it,
        ' the factor renames included, is done.
        Dim report As String
        ' Every local is declared up front and relies on the default value of zero. rowIndex,
        ' covRow and sortedIndex are never assigned before their first use, so they start at 0.
        Dim minIndex As Long, sortedIndex As Long, rowIndex As Long
        Dim pointCode As Integer, refIndex As Integer
        Dim covRow As Long
        Dim cumulPercent As Double
        ' insertPos is never assigned and stays 0. It fixes where the two first fields of the
        ' image layer are inserted.
        Dim insertPos As Integer, nbQuickPoints As Integer
        ' illustrCount stays 0 when the background step is skipped, which makes every background
        ' offset computed from it zero.
        Dim illustrCount As Long
        Dim illustrStart As Integer
        Dim gridShape As Shape
        Dim imagesLayerHandle As Integer

        Dim layerPosition As Integer, layerHandle As Integer
        Dim oldLayer As Shapefile
        Dim sortedTable(,) As Double, imageTable(,) As Double
        Dim offset As Long, rowPos As Long, pointOffset As Long, pointIndex As Long, imageIndex As Long
        Dim minCode As Long
        Dim residuals(,) As Double
        Dim nbImages As Long
        Dim memoIndex As Integer
        Dim sumX As Double, sumY As Double
        Dim landmarkCode As String
        Dim imageCount As Long
        Dim residualX As Double, residualY As Double
        Dim refX As Double, refY As Double
        Dim idx As Long
        Dim covariance(,) As Double
        Dim covCol As Long
        Dim sum1 As Double, sum2 As Double, covSum As Double, mean1 As Double, mean2 As Double
        Dim colIndex As Long, colCount As Long
        Dim imageRatio As Double, nbVariables As Double, lastVariable As Double
        Dim lastImage As Long
        Dim reportPath As String
        Dim nbRows As Integer, nbCols As Integer, valIndex As Integer
        Dim acc As Double
        Dim workMatrix(,) As Double, rankOne(,) As Double
        Dim onesRow() As Integer, onesCol() As Integer
        Dim leftVector() As Double, rightVector() As Double
        Dim trace As Double, diagRow As Double, diagCol As Double
        Dim previousValue As Double, currentValue As Double, eigenvalue As Double
        Dim eigenNumber As Integer, nbFactors As Integer
        Dim stopNext As Boolean
        Dim residual As Double, percent As Double
        Dim comp0 As Double, comp1 As Double, comp2 As Double, comp3 As Double, comp4 As Double
        Dim scores(,) As Double
        Dim score As Double
        Dim codeIndex As Integer
        Dim scoreShapes() As String
        Dim xAxisLabel As String, yAxisLabel As String
        Dim xFactor As Integer, yFactor As Integer
        Dim xItem As String, yItem As String
        Dim imageCode As String
        Dim unicode As System.Text.UnicodeEncoding
        Dim cells() As String
        Dim reader As StreamReader
        Dim line As String
        Dim clusters() As Integer
        Dim points()() As Double
        Dim nbClusters As Integer
        Dim kmeansModel As Accord.MachineLearning.KMeans
        Dim clusterModel As Accord.MachineLearning.KMeansClusterCollection
        Dim pointShape As Shape
        Dim shpPath As String, dbfPath As String, shxPath As String, mwdPath As String, mwxPath As String, prjPath As String
        Dim idField As Field, codeField As Field
        Dim attrIndex As Integer
        Dim sourceField As Field
        Dim sourceRow As Long, targetRow As Long
        Dim rowCount As Long
        Dim iterationCount As Integer
        Dim cellText As String
        Dim gridField As Field
        Dim cellRow As Integer, firstRow As Integer, rowSpan As Integer
        Dim dataField As Field
        Dim f1Field As Field, f2Field As Field, f3Field As Field, f4Field As Field, f5Field As Field, f6Field As Field
        Dim clusterAttr As Field
        Dim imagesLayer As Integer
        Dim imagesLayerName As String
        Dim red As Integer, green As Integer, blue As Integer
        Dim labelColor As UInteger
        Dim labelText As String
        Dim labelXMin As Double, labelXMax As Double, labelYMax As Double, labelYMin As Double
        Dim labelX As Double, labelY As Double
        Dim labelRotation As Object
        Dim fieldName As String
        Dim layerExtents As Extents
        Dim xMax As Double, xMin As Double, yMax As Double, yMin As Double
        Dim axisShape As Shape
        Dim axisIdField As Field, nameField As Field
        Dim spanX As Double, spanY As Double
        Dim axisXMin As Double, axisXMax As Double, axisYMin As Double, axisYMax As Double
        Dim axisString As String
        Dim yAxisShape As Shape
        Dim axesLayer As Integer
        Dim axesLayerName As String
        Dim borderShape As Shape
        Dim borderString As String
        Dim borderLayer As Integer
        Dim borderLayerName As String
        Dim corners(,) As Double
        Dim nbDeformed As Long
        Dim deformed(,) As String
        Dim deformedIndex As Long
        Dim cornerX As Double, cornerY As Double
        Dim refPoint As Long
        Dim vectorPos As Long
        Dim refPoints(,) As Double, targetPoints(,) As Double
        Dim cornerIndex As Integer
        Dim pointCount As Long
        Dim gridCellCount As Long, illustrCellCount As Long
        Dim deformedPos As Integer, pointCounter As Integer, linkIndex As Integer, refCount As Integer
        Dim nbPoints As Long
        Dim codeText As String
        Dim tmpX As Double, tmpY As Double, distance As Double
        Dim deltaX As Double, deltaY As Double, factor As Double, px As Double, py As Double
        Dim distances(,) As Double
        Dim pivotRow As Long, pivotCol As Long
        Dim coefX() As Double, coefY() As Double
        Dim lastCol As Long
        Dim sumCoefX As Double, sumCoefY As Double
        Dim pos As Integer
        Dim maxCoords As Long
        Dim gridFile As Shapefile
        Dim gridCount As Long
        Dim coords() As String
        Dim cellId As Double, cellNumber As Double
        Dim coordLength As Long
        Dim objectCount As Long
        Dim nbCoords As Double
        Dim lastCoord As Integer, coordIndex As Integer
        Dim lastCoordL As Long
        Dim modelPos As Integer, linkedCount As Integer, linkPointCount As Integer, linkCoordPos As Integer
        Dim modelPoint As String
        Dim cellPos As Integer, pointTotal As Integer, cellStart As Integer
        Dim coordPos As Integer, coordPos2 As Integer, illustrPos As Integer
        Dim linkPos As Integer, linkCoord As Integer
        Dim centers(,) As String
        Dim sumCenterX As Double, sumCenterY As Double
        Dim spaceSize As Double, gridSize As Double, scaleFactor As Double
        Dim cornerCode As String
        Dim minValue As Double, maxValue As Double
        Dim rangeLeft As Double, rangeRight As Double, rangeTop As Double, rangeBottom As Double
        Dim meanX As Double, meanY As Double
        Dim shiftX As Double, shiftY As Double
        Dim shiftLeft As Double, shiftTop As Double, shiftRight As Double, shiftBottom As Double
        Dim gridIndex As Integer
        Dim gridShp As String, gridDbf As String, gridShx As String, gridMwd As String, gridMwx As String, gridPrj As String
        Dim gridIdField As Field, modelField As Field
        Dim gridLayer As Integer
        Dim gridLayerName As String
        Dim illustrType As ShpfileType
        Dim illustrIndex As Integer
        Dim illustrShp As String, illustrDbf As String, illustrShx As String, illustrMwd As String, illustrMwx As String, illustrPrj As String
        Dim illustrIdField As Field, illustrField As Field
        Dim illustrLayer As Integer
        Dim illustrLayerName As String
        Dim linkPoints As Integer, pointPos As Integer, linkShapeIndex As Integer
        Dim linksShp As String, linksDbf As String, linksShx As String
        Dim linksLayer As Integer
        Dim linksLayerName As String
        Dim linkShape As Shape
        Dim linkCoordPos2 As Integer
        Dim linkPoint As MapWinGIS.Point
        Dim screeSeries As Series
        Dim layerFile As Shapefile
        Dim layerSuffix As String
        Dim selectionBox As Extents
        Dim boxXMin As Double, boxYMin As Double, boxXMax As Double, boxYMax As Double
        Dim centerX As Double, centerY As Double
        Dim multiPoints As Shapefile
        Dim hullIdField As Field, clusterField As Field
        Dim clusterPoint As Shape
        Dim lastSep As Integer
        Dim serialized As String
        Dim textLength As Integer
        Dim coordText As String
        Dim pointCoords() As String, pairCoords() As String
        Dim hullString As String
        Dim multiPoint As Shape
        Dim clusterSize As Integer
        Dim hullShape As Shape
        Dim lastShape As Double
        Dim clusterLayer As Integer
        Dim clusterLayerName As String

        ' The wait cursor and the disabled Button1 last for the whole run. Both are restored only
        ' at the end of the procedure.
        Me.Cursor = Cursors.WaitCursor
        Button1.Enabled = False
        ' These Principal toolbar buttons are enabled in every interface mode. The Interfacex = 2
        ' block repeats them and enables the rest of the toolbar as well.
        My.Forms.Principal.ToolStripButton2.Enabled = True
        My.Forms.Principal.ToolStripButton20.Enabled = True
        My.Forms.Principal.ToolStripButton21.Enabled = True
        My.Forms.Principal.ToolStripButton22.Enabled = True
        My.Forms.Principal.ToolStripButton23.Enabled = True
        My.Forms.Principal.ToolStripButton48.Enabled = True
        My.Forms.Principal.ToolStripButton25.Enabled = True
        My.Forms.Principal.ToolStripButton55.Enabled = True
        My.Forms.Principal.ToolStripButton50.Enabled = True
        My.Forms.Principal.ToolStripButton53.Enabled = True
        My.Forms.Principal.ToolStripDropDownButton3.Enabled = True
        If Module1.Interfacex = 2 Then
            My.Forms.Principal.ToolStripButton2.Enabled = True
            My.Forms.Principal.ToolStripButton20.Enabled = True
            My.Forms.Principal.ToolStripButton21.Enabled = True
            My.Forms.Principal.ToolStripButton22.Enabled = True
            My.Forms.Principal.ToolStripButton23.Enabled = True
            My.Forms.Principal.ToolStripButton48.Enabled = True
            My.Forms.Principal.ToolStripButton25.Enabled = True
            My.Forms.Principal.ToolStripButton55.Enabled = True
            My.Forms.Principal.ToolStripButton50.Enabled = True
            My.Forms.Principal.ToolStripButton53.Enabled = True
            My.Forms.Principal.ToolStripDropDownButton3.Enabled = True
            My.Forms.Principal.ToolStripButton3.Enabled = True
            My.Forms.Principal.ToolStripButton4.Enabled = True
            My.Forms.Principal.ToolStripButton7.Enabled = True
            My.Forms.Principal.ToolStripButton10.Enabled = True
            My.Forms.Principal.ToolStripButton11.Enabled = True
            My.Forms.Principal.ToolStripButton26.Enabled = True
            My.Forms.Principal.ToolStripButton27.Enabled = True
            My.Forms.Principal.ToolStripButton28.Enabled = True
            My.Forms.Principal.ToolStripButton29.Enabled = True
            My.Forms.Principal.ToolStripButton54.Enabled = True
            My.Forms.Principal.ToolStripButton1.Enabled = True
            My.Forms.Principal.ToolStripButton5.Enabled = True
            My.Forms.Principal.ToolStripButton6.Enabled = True
            My.Forms.Principal.ToolStripButton12.Enabled = True
            My.Forms.Principal.ToolStripButton13.Enabled = True
            My.Forms.Principal.ToolStripButton14.Enabled = True
            My.Forms.Principal.ToolStripButton15.Enabled = True
            My.Forms.Principal.ToolStripButton32.Enabled = True
            My.Forms.Principal.ToolStripButton33.Enabled = True
            My.Forms.Principal.ToolStripButton56.Enabled = True
            My.Forms.Principal.ToolStripButton41.Enabled = True
            My.Forms.Principal.ToolStripButton24.Enabled = True
            My.Forms.Principal.ToolStripComboBox1.Enabled = True
            ' DropDownList makes the combo box selection only, so its field list can't be typed
            ' over.
            My.Forms.Principal.ToolStripComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
            My.Forms.Principal.ToolStripDropDownButton8.Enabled = True
            My.Forms.Principal.ToolStripDropDownButton9.Enabled = True
        End If
        ' Output of the tangent-space test forms is closed or emptied before any new layer is
        ' built, so the maps hold only this run's layers.
        My.Forms.Test_espacetangent.Close()
        Module1.effacerform()
        My.Forms.TestEspaceTangent2.AxMap2.RemoveAllLayers()

        ' Every layer listed in Legend2 has its shapefile closed, its labels cleared and is then
        ' removed. The loop bound is read once, before any removal.
        For layerPos As Integer = 0 To My.Forms.Contrôle.Legend2.Layers.Count - 1
            layerPosition = My.Forms.Principal.AxMap2.get_LayerPosition(layerPos)
            layerHandle = My.Forms.Principal.AxMap2.get_LayerHandle(layerPosition)
            oldLayer = My.Forms.Principal.AxMap2.get_Shapefile(layerHandle)
            oldLayer.Close()
            My.Forms.Contrôle.Legend2.Map.ClearLabels(layerHandle)
            My.Forms.Contrôle.Legend2.Layers.Remove(layerHandle)
        Next
        ' Update forces the map and the legend to repaint now that their layers are gone.
        DirectCast(My.Forms.Principal.AxMap2, Control).Update()
        DirectCast(My.Forms.Contrôle.Legend2, Control).Update()

        ' vecto has rows 0 to 100 for factor vectors and one column per coordinate variable, the x
        ' and y of each landmark, so 2n columns; 12 landmarks give 24 columns. The eigen loop
        ' stops after 99 kept factors, so every row it writes stays in range.
        ModuleACP.vecto = New Double(100, Module2.sfpb.NumShapes * 2 - 1) {}
        ' dimtabtri is the total point count plus one, so sortedTable has one spare column past
        ' the last point.
        ModuleACP.dimtabtri = Module2.sfp.NumShapes + 1
        sortedTable = New Double(3, ModuleACP.dimtabtri) {}
        ' imageTable holds one image at a time: four attribute rows by n points.
        imageTable = New Double(3, Module2.sfpb.NumShapes - 1) {}
        offset = 0
        rowPos = 0
        ' The loop steps offset one image block at a time and ends only when offset equals the
        ' total, so the total must be a whole multiple of n. For example, 30 points with n = 10
        ' give three passes.
        Do
            rowPos = 0
            ' Copies the current block out of the text table. Double.Parse follows the current
            ' culture, so the stored text must use its decimal separator.
            For source As Long = offset To offset + Module2.sfpb.NumShapes - 1
                imageTable(0, rowPos) = Double.Parse(ModuleACP.tab10_acp(0, source))
                imageTable(1, rowPos) = Double.Parse(ModuleACP.tab10_acp(1, source))
                imageTable(2, rowPos) = Double.Parse(ModuleACP.tab10_acp(2, source))
                imageTable(3, rowPos) = Double.Parse(ModuleACP.tab10_acp(3, source))
                rowPos += 1
            Next
            ' Selection sort by landmark code. Each of the n passes picks the smallest code left
            ' in row 1 and appends that column to sortedTable at sortedIndex. sortedIndex keeps
            ' counting across images, so each image fills its own block; codes 4, 2, 7 are
            ' appended as 2, 4, 7.
            For pass As Integer = 0 To Module2.sfpb.NumShapes - 1
                ' The start value lies above any real code. It is a Long, so codes are compared as
                ' whole numbers.
                minCode = 999999999999999
                For candidate As Integer = 0 To Module2.sfpb.NumShapes - 1
                    ' Because the test is <=, the last of several equal codes wins. Each winner is
                    ' then marked, so a duplicated code is still taken once per occurrence.
                    If imageTable(1, candidate) <= minCode Then
                        minCode = CLng(imageTable(1, candidate))
                        minIndex = candidate
                    End If
                Next
                sortedTable(0, sortedIndex) = imageTable(0, minIndex)
                sortedTable(1, sortedIndex) = imageTable(1, minIndex)
                sortedTable(2, sortedIndex) = imageTable(2, minIndex)
                sortedTable(3, sortedIndex) = imageTable(3, minIndex)
                sortedIndex += 1
                ' 1.0E+16 exceeds the start value 999999999999999, so a column already taken never
                ' passes the test again.
                imageTable(1, minIndex) = 1.0E+16
            Next
            offset += Module2.sfpb.NumShapes
        Loop While offset <> Module2.sfp.NumShapes

        ' The text table is rewritten in code order within each image. The residual, memocherch
        ' and mean-shape steps all walk tab10_acp in this order and depend on it.
        For row As Integer = 0 To Module2.sfp.NumShapes
            ModuleACP.tab10_acp(0, row) = CStr(sortedTable(0, row))
            ModuleACP.tab10_acp(1, row) = CStr(sortedTable(1, row))
            ModuleACP.tab10_acp(2, row) = CStr(sortedTable(2, row))
            ModuleACP.tab10_acp(3, row) = CStr(sortedTable(3, row))
        Next

        ' LN = "FR" selects French text and any other value selects English. Both branches write
        ' the same items in the same order.
        If ModuleACP.LN = "FR" Then
            report &= "Résulats de l'ACP" & vbCrLf & vbCrLf
            report &= "Informations générales" & vbCrLf
            report = report & "Date :" & vbTab & DateTime.Now & vbCrLf
            ' Throughout the procedure, Chargement.RadioButton3 marks the consensus reference and
            ' RadioButton1 marks the external one. The residual and deformation steps test each of
            ' them separately.
            If My.Forms.Chargement.RadioButton3.Checked Then
                report &= "Référence :" & vbTab & "Consensus" & vbCrLf
            Else
                report &= "Référence :" & vbTab & "Fichier externe" & vbCrLf
            End If
            ' Both arms of the outer test choose the text only from Ajustement.RadioButton1, so
            ' the printed superimposition type depends on that radio button alone.
            If CheckBox1.Checked Then
                If My.Forms.Ajustement.RadioButton1.Checked Then
                    report &= "Type de superposition :" & vbTab & "Partielle" & vbCrLf
                Else
                    report &= "Type de superposition :" & vbTab & "Totale" & vbCrLf
                End If
            ElseIf My.Forms.Ajustement.RadioButton1.Checked Then
                report &= "Type de superposition :" & vbTab & "Partielle" & vbCrLf
            Else
                report &= "Type de superposition :" & vbTab & "Totale" & vbCrLf
            End If
            ' cpiter is printed here, before the consensus branch recounts it from DataGridView1,
            ' so this entry shows the count left by earlier code.
            report = report & "Nombre d'itérations :" & vbTab & Module2.cpiter & vbCrLf
            If My.Forms.Ajustement.CheckBox1.Checked Then
                report &= "Ajustement de la taille :" & vbTab & "oui (l'espace morphologioque correspopnd à un espace des conformations)" & vbCrLf
            Else
                report &= "Ajustement de la taille :" & vbTab & "non (l'espace morphologioque correspond à un espace des formes)" & vbCrLf
            End If
            If My.Forms.Ajustement.CheckBox2.Checked Then
                report &= "Projection orthogonale sur l'espace tangent :" & vbTab & "oui" & vbCrLf
            Else
                report &= "Projection orthogonale sur l'espace tangent :" & vbTab & "non" & vbCrLf
            End If
            report = report & "Résolution de la grille :" & vbTab & Module1.nbmaillepub & vbCrLf
            report = report & "Axe des x : facteur " & vbTab & ComboBox1.SelectedItem & vbCrLf
            report = report & "Axe des y : facteur " & vbTab & ComboBox2.SelectedItem & vbCrLf
            report = report & "Nombre de clusters K-means : " & vbTab & NumericUpDown1.Value & vbCrLf
            ' Three separate tests: a ComboBox6 index outside 0 to 2 writes no initialization
            ' entry.
            If ComboBox6.SelectedIndex = 0 Then
                report &= "Méthode d'initialisation des clusters :" & vbTab & "uniforme" & vbCrLf
            End If
            If ComboBox6.SelectedIndex = 1 Then
                report &= "Méthode d'initialisation des clusters :" & vbTab & "K-means++" & vbCrLf
            End If
            If ComboBox6.SelectedIndex = 2 Then
                report &= "Méthode d'initialisation des clusters :" & vbTab & "PAM" & vbCrLf
            End If
            report = report & "Chemin du projet :" & vbTab & Module2.PathPROJET & vbCrLf
            report = report & "Nombre de points par image :" & vbTab & Module2.sfpb.NumShapes & vbCrLf
            ' The image count is computed as a Double division, so it is printed as a whole number
            ' only when the total is a multiple of n.
            report = report & "Nombre d'images :" & vbTab & (Module2.sfp.NumShapes / Module2.sfpb.NumShapes) & vbCrLf & vbCrLf
            report &= "Référence" & vbCrLf & vbCrLf
            report &= "X" & vbTab & "Y" & vbCrLf
        Else
            report &= "PCA results" & vbCrLf & vbCrLf
            report &= "General information" & vbCrLf
            report = report & "Date :" & vbTab & DateTime.Now & vbCrLf
            If My.Forms.Chargement.RadioButton3.Checked Then
                report &= "Reference :" & vbTab & "Consensus" & vbCrLf
            Else
                report &= "Reference :" & vbTab & "External file" & vbCrLf
            End If
            If My.Forms.Ajustement.CheckBox1.Checked Then
                If My.Forms.Ajustement.RadioButton1.Checked Then
                    report &= "Type of superimposition:" & vbTab & "Partial" & vbCrLf
                Else
                    report &= "Type of superimposition:" & vbTab & "Full" & vbCrLf
                End If
            ElseIf My.Forms.Ajustement.RadioButton1.Checked Then
                report &= "Type of superimposition::" & vbTab & "Partial" & vbCrLf
            Else
                report &= "Type of superimposition:" & vbTab & "Full" & vbCrLf
            End If
            report = report & "Number of iterations:" & vbTab & Module2.cpiter & vbCrLf
            If My.Forms.Ajustement.CheckBox1.Checked Then
                report &= "Size adjustment:" & vbTab & "Yes (the morphospace corresponds to the shape space)" & vbCrLf
            Else
                report &= "Size adjustment:" & vbTab & "No (the morphospace corresponds to the form space)" & vbCrLf
            End If
            If My.Forms.Ajustement.CheckBox2.Checked Then
                report &= "Orthogonal projection on tangent space:" & vbTab & "Yes" & vbCrLf
            Else
                report &= "Orthogonal projection on tangent space:" & vbTab & "No" & vbCrLf
            End If
            report = report & "Grid resolution:" & vbTab & Module1.nbmaillepub & vbCrLf
            report = report & "x-axis: factor" & vbTab & ComboBox1.SelectedItem & vbCrLf
            report = report & "Y-axis: factor" & vbTab & ComboBox2.SelectedItem & vbCrLf
            report = report & "Number of K-means clusters:" & vbTab & NumericUpDown1.Value & vbCrLf
            If ComboBox6.SelectedIndex = 0 Then
                report &= "Cluster initialization method:" & vbTab & "uniform" & vbCrLf
            End If
            If ComboBox6.SelectedIndex = 1 Then
                report &= "Cluster initialization method:" & vbTab & "K-means++" & vbCrLf
            End If
            If ComboBox6.SelectedIndex = 2 Then
                report &= "Cluster initialization method:" & vbTab & "PAM" & vbCrLf
            End If
            report = report & "Project path:" & vbTab & Module2.PathPROJET & vbCrLf
            report = report & "Number of points per image:" & vbTab & Module2.sfpb.NumShapes & vbCrLf
            report = report & "Number of images:" & vbTab & (Module2.sfp.NumShapes / Module2.sfpb.NumShapes) & vbCrLf & vbCrLf
            report &= "Reference" & vbCrLf & vbCrLf
            report &= "X" & vbTab & "Y" & vbCrLf
        End If
        ' The reference coordinates are listed in the row order of tab1b_acp, rows 2 and 3 giving
        ' x and y, whichever reference mode is chosen.
        For refRow As Integer = 0 To Module2.sfpb.NumShapes - 1
            report = report & ModuleACP.tab1b_acp(2, refRow) & vbTab & ModuleACP.tab1b_acp(3, refRow) & vbCrLf
        Next
        report &= vbCrLf & vbCrLf
        ' pointIndex walks every column of tab10_acp across all images. imageIndex is the residual
        ' column, and rowIndex (still 0) is the residual row.
        pointOffset = 0
        pointIndex = 0
        imageIndex = 0
        ' residuals has 2n rows, with row 2k the x and row 2k+1 the y of landmark k, and one
        ' column per image. With n = 3 and 4 images it is 6 by 4.
        residuals = New Double(Module2.sfpb.NumShapes * 2 - 1, CInt(Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1)) {}
        nbImages = CLng(Module2.sfp.NumShapes / Module2.sfpb.NumShapes)
        imageIndex = 0
        memoIndex = 0
        imageCount = CLng(Module2.sfp.NumShapes / Module2.sfpb.NumShapes)
        ' moyajust is the mean shape, one row per landmark plus a spare, holding the code, mean x
        ' and mean y as text. It is filled only in consensus mode.
        ModuleACP.moyajust = New String(Module2.sfpb.NumShapes, 2) {}
        idx = 0
        My.Forms.Principal.AxMap2.DoubleBuffer = True
        ' The optional residual header X0 Y0 X1 Y1 follows the same interleaved order as the
        ' residual rows.
        If CheckBox4.Checked Then
            If ModuleACP.LN = "FR" Then
                report &= "Résidus" & vbCrLf
            Else
                report &= "Residuals" & vbCrLf
            End If
            For landmark As Integer = 0 To Module2.sfpb.NumShapes - 1
                report = report & "X" & landmark & vbTab & "Y" & landmark & vbTab
            Next
            report &= vbCrLf
        End If
        ' memocherch receives, for each processed point in order, the index of its matching
        ' reference row. That row is in moyajust with the consensus and in tab1b_acp with an
        ' external reference. Its first n entries, those of the first image, are reused later to
        ' build the deformed shapes and the links.
        ModuleACP.memocherch = New Integer(Module2.sfp.NumShapes) {}

        ' Residuals to the consensus
        If My.Forms.Chargement.RadioButton3.Checked Then
            ' The mean shape takes its codes from the first image's columns, sums the coordinates
            ' of every column with that code across all images and divides by the image count. A
            ' code with x = 1.0 in one image and 3.0 in another gets a mean x of 2.0, which
            ' assumes each code occurs once per image.
            For landmark As Integer = 0 To Module2.sfpb.NumShapes - 1
                sumX = 0
                sumY = 0
                landmarkCode = ModuleACP.tab10_acp(1, landmark)
                For row As Integer = 0 To Module2.sfp.NumShapes - 1
                    If ModuleACP.tab10_acp(1, row) = landmarkCode Then
                        sumX += Double.Parse(ModuleACP.tab10_acp(2, row))
                        sumY += Double.Parse(ModuleACP.tab10_acp(3, row))
                    End If
                Next
                ModuleACP.moyajust(idx, 0) = landmarkCode
                ModuleACP.moyajust(idx, 1) = CStr(sumX / imageCount)
                ModuleACP.moyajust(idx, 2) = CStr(sumY / imageCount)
                idx += 1
            Next
            ' Each point is matched to its mean row, then its residual is stored. memocherch gets
            ' one entry per point in the same pass.
            For row As Integer = 0 To Module2.sfp.NumShapes - 1
                px = Double.Parse(ModuleACP.tab10_acp(2, pointIndex))
                py = Double.Parse(ModuleACP.tab10_acp(3, pointIndex))
                pointCode = CInt(ModuleACP.tab10_acp(1, pointIndex))
                For candidate As Integer = 0 To Module2.sfpb.NumShapes - 1
                    ' The match compares text: pointCode.ToString() against a code that CStr wrote
                    ' from a Double. It only works for whole-number codes, so 5.0 is stored as "5"
                    ' and matches.
                    If ModuleACP.moyajust(candidate, 0) = pointCode.ToString() Then
                        refIndex = candidate
                        ModuleACP.memocherch(memoIndex) = refIndex
                        memoIndex += 1
                        Exit For
                    End If
                Next
                refX = Double.Parse(ModuleACP.moyajust(refIndex, 1))
                refY = Double.Parse(ModuleACP.moyajust(refIndex, 2))
                residualX = px - refX
                residualY = py - refY
                ' rowIndex goes 0, 2, ..., 2(n-1) within an image, then wraps to 0 while
                ' imageIndex moves on. With n = 3 it goes 0, 2, 4 and then 0 for the next image.
                residuals(rowIndex, imageIndex) = residualX
                residuals(rowIndex + 1, imageIndex) = residualY
                If CheckBox4.Checked Then
                    report = report & residuals(rowIndex, imageIndex) & vbTab & residuals(rowIndex + 1, imageIndex) & vbTab
                End If
                If rowIndex = (Module2.sfpb.NumShapes - 1) * 2 Then
                    rowIndex = 0
                    imageIndex += 1
                    If CheckBox4.Checked Then
                        report &= vbCrLf
                    End If
                Else
                    rowIndex += 2
                End If
                pointIndex += 1
            Next
        End If

        ' Residuals to an external reference
        If My.Forms.Chargement.RadioButton1.Checked Then
            ' External mode uses the same residual layout, but rowIndex is reset at the start of
            ' each image rather than wrapped.
            imageIndex = 0
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                rowIndex = 0
                For idx = 0 To Module2.sfpb.NumShapes - 1
                    px = Double.Parse(ModuleACP.tab10_acp(2, pointIndex))
                    py = Double.Parse(ModuleACP.tab10_acp(3, pointIndex))
                    pointCode = CInt(ModuleACP.tab10_acp(1, pointIndex))
                    For candidate As Integer = 0 To Module2.sfpb.NumShapes - 1
                        ' The reference code is compared as a number through CDbl, and Exit For
                        ' keeps the first matching reference row.
                        If CDbl(ModuleACP.tab1b_acp(0, candidate)) = pointCode Then
                            refIndex = candidate
                            ModuleACP.memocherch(memoIndex) = refIndex
                            memoIndex += 1
                            Exit For
                        End If
                    Next
                    refX = Double.Parse(ModuleACP.tab1b_acp(2, refIndex))
                    refY = Double.Parse(ModuleACP.tab1b_acp(3, refIndex))
                    ' The residual is taken straight from the external reference with no mean
                    ' step, so its mean need not be zero. The covariance step subtracts each
                    ' variable's mean anyway.
                    residuals(rowIndex, imageIndex) = px - refX
                    residuals(rowIndex + 1, imageIndex) = py - refY
                    If CheckBox4.Checked Then
                        report = report & residuals(rowIndex, imageIndex) & vbTab & residuals(rowIndex + 1, imageIndex) & vbTab
                    End If
                    rowIndex += 2
                    pointIndex += 1
                Next
                pointOffset += Module2.sfpb.NumShapes
                imageIndex += 1
                If CheckBox4.Checked Then
                    report &= vbCrLf
                End If
            Next
        End If

        If CheckBox5.Checked Then
            report &= vbCrLf
            If ModuleACP.LN = "FR" Then
                report &= "Matrice de covariance" & vbCrLf
            Else
                report &= "Covariance matrix" & vbCrLf
            End If
        End If

        ' Covariance matrix
        covariance = New Double(Module2.sfpb.NumShapes * 2 - 1, Module2.sfpb.NumShapes * 2 - 1) {}
        ' imageRatio is the image count and is the divisor below, so this is the covariance
        ' divided by N rather than N - 1.
        imageRatio = Module2.sfp.NumShapes / Module2.sfpb.NumShapes
        nbVariables = Module2.sfpb.NumShapes * 2
        lastVariable = Module2.sfpb.NumShapes * 2 - 1
        lastImage = nbImages - 1
        ' For each row variable, the Do loop visits all 2n column variables, counting them with
        ' colCount. covRow and covCol are separate counters that track variable and colIndex.
        For variable As Double = 0 To lastVariable
            covSum = 0
            colIndex = 0
            colCount = 0
            covCol = 0
            Do
                colCount += 1
                sum1 = 0
                sum2 = 0
                For image As Long = 0 To lastImage
                    sum1 += residuals(variable, image)
                    sum2 += residuals(colIndex, image)
                Next
                ' The means are recomputed for every pair. For example, residuals 1 and 3 (mean 2)
                ' against 2 and 6 (mean 4) give (-1)(-2) + (1)(2) = 4, which divided by 2 images
                ' gives 2.
                mean1 = sum1 / nbImages
                mean2 = sum2 / nbImages
                covSum = 0
                For image As Long = 0 To lastImage
                    covSum += (residuals(variable, image) - mean1) * (residuals(colIndex, image) - mean2)
                Next
                covariance(covRow, covCol) = covSum / imageRatio
                If CheckBox5.Checked Then
                    report = report & covariance(covRow, covCol) & vbTab
                End If
                covCol += 1
                colIndex += 1
            Loop While colCount <> nbVariables
            covRow += 1
            If CheckBox5.Checked Then
                report &= vbCrLf
            End If
        Next
        report &= vbCrLf
        ' dimcovar = 2n is the matrix size. cumulvalprop gets 2n + 1 slots, one percentage per
        ' eigen iteration, taken in iteration order through valIndex.
        ModuleACP.dimcovar = Module2.sfpb.NumShapes * 2
        ModuleACP.cumulvalprop = New Double(ModuleACP.dimcovar) {}
        valIndex = 0
        If ModuleACP.LN = "FR" Then
            report &= "Valeurs propres" & vbCrLf
            report &= "Vecteur propre" & vbTab & "Valeur propre" & vbTab & "Variabilité (%)" & vbTab & "% cumulé" & vbCrLf
        Else
            report &= "Eigenvalues" & vbCrLf
            report &= "Eigenvector" & vbTab & "Eigenvalue" & vbTab & "Variability (%)" & vbTab & "cumulative %" & vbCrLf
        End If

        ' Eigen decomposition by power iteration and deflation
        workMatrix = New Double(ModuleACP.dimcovar - 1, ModuleACP.dimcovar - 1) {}
        rankOne = New Double(ModuleACP.dimcovar - 1, ModuleACP.dimcovar - 1) {}
        acc = 0
        nbRows = ModuleACP.dimcovar
        nbCols = ModuleACP.dimcovar
        onesRow = New Integer(nbRows - 1) {}
        onesCol = New Integer(nbCols - 1) {}
        leftVector = New Double(nbRows - 1) {}
        rightVector = New Double(nbCols - 1) {}
        For row As Integer = 0 To nbRows - 1
            For col As Integer = 0 To nbCols - 1
                workMatrix(row, col) = covariance(row, col)
            Next
        Next
        ' The trace, the sum of the diagonal, equals the total variance and the sum of all
        ' eigenvalues. Each eigenvalue divided by it gives that component's share; a trace of 8
        ' and an eigenvalue of 6 give 75%.
        trace = 0
        diagRow = 0
        diagCol = 0
        For col As Integer = 0 To nbCols - 1
            trace += covariance(diagRow, diagCol)
            diagCol += 1
            diagRow += 1
        Next
        acc = 0
        For row As Integer = 0 To ModuleACP.dimcovar - 1
            onesRow(row) = 1
            onesCol(row) = 1
        Next
        eigenNumber = 1
        nbFactors = 0
        stopNext = False
        ' One power iteration is run per possible component, up to 2n. A component rejected by the
        ' filter below is still subtracted from the matrix.
        For component As Integer = 0 To nbRows - 1
            ' The start vector is the sign pattern of the first column; a column (0.4, -0.1, 0.2)
            ' starts it at (1, -1, 1).
            For row As Integer = 0 To nbRows - 1
                If workMatrix(row, 0) < 0 Then
                    leftVector(row) = -1
                Else
                    leftVector(row) = 1
                End If
            Next
            acc = 0
            ' Each pass computes right = leftᵀ·W and normalises it, then left = W·right and
            ' normalises it. For a symmetric W both converge to the dominant eigenvector, and the
            ' norm converges to its eigenvalue, which is not negative for a covariance matrix.
            Do
                ' Only the first entry, scaled by 1000 and rounded to six places, is compared
                ' between passes. The loop ends once that entry is steady to about 1e-9.
                previousValue = leftVector(0) * 1000
                For col As Integer = 0 To nbCols - 1
                    acc = 0
                    For row As Integer = 0 To nbRows - 1
                        acc += leftVector(row) * workMatrix(row, col)
                    Next
                    rightVector(col) = acc
                Next
                acc = 0
                For col As Integer = 0 To nbCols - 1
                    acc += rightVector(col) * rightVector(col)
                Next
                eigenvalue = Math.Sqrt(acc)
                For col As Integer = 0 To nbCols - 1
                    rightVector(col) = rightVector(col) / eigenvalue
                Next
                For row As Integer = 0 To nbRows - 1
                    acc = 0
                    For col As Integer = 0 To nbCols - 1
                        acc += rightVector(col) * workMatrix(row, col)
                    Next
                    leftVector(row) = acc
                Next
                acc = 0
                For row As Integer = 0 To nbRows - 1
                    acc += leftVector(row) * leftVector(row)
                Next
                eigenvalue = Math.Sqrt(acc)
                For row As Integer = 0 To nbRows - 1
                    leftVector(row) = leftVector(row) / eigenvalue
                Next
                currentValue = leftVector(0) * 1000
            Loop While Math.Round(currentValue, 6) <> Math.Round(previousValue, 6)
            ' rankOne = eigenvalue · left · rightᵀ is the part of W along the component found.
            ' Subtracting it further down (deflation) makes the next largest component the
            ' dominant one on the following pass.
            For row As Integer = 0 To nbRows - 1
                For col As Integer = 0 To nbCols - 1
                    rankOne(row, col) = leftVector(row) * rightVector(col) * eigenvalue
                Next
            Next
            residual = 0
            For row As Double = Module1.o To nbRows - 1
                For col As Integer = 0 To nbCols - 1
                    residual += rankOne(row, col) * rankOne(row, col)
                Next
            Next
            ' The percentage is always taken against the original trace, so successive shares add
            ' up toward 100. It is stored in cumulvalprop even when the filter below rejects the
            ' component.
            percent = eigenvalue / trace * 100
            ModuleACP.cumulvalprop(valIndex) = percent
            valIndex += 1
            cumulPercent += percent
            For row As Integer = 0 To nbRows - 1
                For col As Integer = 0 To nbCols - 1
                    workMatrix(row, col) = workMatrix(row, col) - rankOne(row, col)
                Next
            Next
            ' The first five entries are read, so the matrix must have at least five variables,
            ' that is at least three landmarks.
            comp0 = Math.Round(leftVector(0), 6)
            comp1 = Math.Round(leftVector(1), 6)
            comp2 = Math.Round(leftVector(2), 6)
            comp3 = Math.Round(leftVector(3), 6)
            comp4 = Math.Round(leftVector(4), 6)
            ' A component is kept only when each of its first five rounded entries differs from
            ' the next one. A vector such as (0.5, 0.5, ...) is not stored, printed or counted as
            ' a factor.
            If comp0 <> comp1 And comp1 <> comp2 And comp2 <> comp3 And comp3 <> comp4 Then
                For row As Integer = 0 To nbRows - 1
                    ' CheckBox7 stores the vector negated, which flips the sign of every score on
                    ' that factor and the direction of the deformations. The eigenvalue and the
                    ' percentages are unchanged.
                    If CheckBox7.Checked Then
                        ModuleACP.vecto(nbFactors, row) = leftVector(row) * -1
                    Else
                        ModuleACP.vecto(nbFactors, row) = leftVector(row)
                    End If
                Next
                Module1.result = leftVector(0) * leftVector(0)
                ' eigenNumber counts kept components only, while percent and cumulPercent are the
                ' shares of this iteration and of all iterations so far.
                report = report & eigenNumber & vbTab & eigenvalue & vbTab & percent & vbTab & cumulPercent & vbCrLf
                eigenNumber += 1
                nbFactors += 1
                ' The loop exits once stopNext is already set or 99 factors are stored. stopNext
                ' is set after the cumulative share rounds above 100, so one more kept component
                ' is stored after that point. CInt rounds halves to even, so 100.5 gives 100 and
                ' 100.6 gives 101.
                If stopNext Or nbFactors > 98 Then
                    Exit For
                End If
                If CInt(cumulPercent) > 100 Or nbFactors > 98 Then
                    stopNext = True
                End If
            End If
            acc = 0
            eigenvalue = 0
        Next
        ' Nfac2 exposes the number of kept factors in ModuleACP.
        ModuleACP.Nfac2 = nbFactors
        If CheckBox6.Checked Then
            report &= vbCrLf
            If ModuleACP.LN = "FR" Then
                report &= "Vecteurs propres" & vbCrLf
            Else
                report &= "Eigenvectors" & vbCrLf
            End If
            ' Eigenvector table: one column per kept factor, headed 1, 2, ..., and one row per
            ' variable in x0, y0, x1, y1 order.
            For factorNumber As Integer = 1 To nbFactors
                report = report & factorNumber & vbTab
            Next
            report &= vbCrLf
            For row As Integer = 0 To nbRows - 1
                For factorRow As Integer = 0 To nbFactors - 1
                    report = report & ModuleACP.vecto(factorRow, row) & vbTab
                Next
                report &= vbCrLf
            Next
            report &= vbCrLf
        End If
        report &= vbCrLf

        ' Scores of the images
        If ModuleACP.LN = "FR" Then
            ' The title ends with vbLf instead of vbCrLf. ReadLine splits on both when the report
            ' is read back, so the grid is unaffected.
            report &= "Scores ACP des images" & vbLf
            report &= "ID_image" & vbTab & "Code_image" & vbTab
            For factorNumber As Integer = 1 To nbFactors
                report = report & "F" & factorNumber.ToString() & vbTab
            Next
            report &= vbCrLf
        Else
            report &= "PCA scores of images" & vbLf
            report &= "Image_ID" & vbTab & "Image_code" & vbTab
            For factorNumber As Integer = 1 To nbFactors
                report = report & "F" & factorNumber.ToString() & vbTab
            Next
            report &= vbCrLf
        End If
        ' Each score is the dot product of a factor vector with an image's residual column, that
        ' is, its projection on the factor. A vector (0.6, 0.8) and residuals (1, 2) give 0.6 +
        ' 1.6 = 2.2.
        scores = New Double(nbFactors, CInt(Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1)) {}
        codeIndex = 0
        ' The loop includes row nbFactors. That vecto row is still zero from its allocation in
        ' this run, so the extra score row is 0, and the printing loop stops before it.
        For factorRow As Integer = 0 To nbFactors
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                score = 0
                For variable As Integer = 0 To Module2.sfpb.NumShapes * 2 - 1
                    score += ModuleACP.vecto(factorRow, variable) * residuals(variable, image)
                Next
                scores(factorRow, image) = score
            Next
        Next
        For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
            report = report & image & vbTab
            ' The image code is read from tab1I2_acp at 0, n, 2n, ..., the first point of each
            ' image, so that table must follow the same block layout as tab10_acp.
            imageCode = ModuleACP.tab1I2_acp(codeIndex)
            codeIndex += Module2.sfpb.NumShapes
            report = report & imageCode & vbTab
            For factorRow As Integer = 0 To nbFactors - 1
                report = report & scores(factorRow, image) & vbTab
            Next
            report &= vbCrLf
        Next
        ' scoreShapes holds one point string "1;x|y|" per image. The "1;" prefix is paired with
        ' SHP_POINT in the background step further down.
        scoreShapes = New String(CInt(Module2.sfp.NumShapes / Module2.sfpb.NumShapes)) {}
        xItem = CStr(ComboBox1.SelectedItem)
        yItem = CStr(ComboBox2.SelectedItem)
        ' The factor number is the combo text minus its first character, so "F3" gives 3.
        xFactor = Integer.Parse(Strings.Right(xItem, Len(xItem) - 1))
        If ModuleACP.LN = "FR" Then
            ' When the chosen factor was not kept, the last kept one is used. Replace swaps the
            ' old item text everywhere in the report, so "F7" becomes "F5". This only takes effect
            ' because the report has not yet been written to disk.
            If xFactor > nbFactors Then
                MsgBox("Le facteur de l'axe horizontal n'est pas calculé. L'ACP va utiliser le dernier facteur (facteur numéro " & nbFactors & ").", MsgBoxStyle.OkOnly)
                Dim oldFactor As String = CStr(ComboBox1.SelectedItem)
                Dim newFactor As String = "F" & nbFactors.ToString()
                xItem = newFactor
                report = report.Replace(oldFactor, newFactor)
                ' FX and FY are zero-based row indexes into vecto and scores, so "F1" gives 0.
                ModuleACP.FX = nbFactors - 1
            Else
                ModuleACP.FX = xFactor - 1
            End If
        Else
            If xFactor > nbFactors Then
                MsgBox("The horizontal axis component is not calculated. The PCA will use the last component (component number " & nbFactors & ")", MsgBoxStyle.OkOnly)
                Dim oldFactor As String = CStr(ComboBox1.SelectedItem)
                Dim newFactor As String = "F" & nbFactors.ToString()
                xItem = newFactor
                report = report.Replace(oldFactor, newFactor)
                ModuleACP.FX = nbFactors - 1
            Else
                ModuleACP.FX = xFactor - 1
            End If
        End If
        ' The axis label joins the factor text and a percentage rounded to two places, for example
        ' "F2 (18.37%)". It is written into the axes layer.
        xAxisLabel = xItem & " (" & Math.Round(ModuleACP.cumulvalprop(ModuleACP.FX), 2) & "%)"
        yFactor = Integer.Parse(Strings.Right(yItem, Len(yItem) - 1))
        If ModuleACP.LN = "FR" Then
            If yFactor > nbFactors Then
                MsgBox("le facteur de l'axe vertical n'est pas calculé. L'ACP va utiliser le dernier facteur (facteur numéro " & nbFactors & ").", MsgBoxStyle.OkOnly)
                Dim oldFactor As String = CStr(ComboBox2.SelectedItem)
                Dim newFactor As String = "F" & nbFactors.ToString()
                yItem = newFactor
                report = report.Replace(oldFactor, newFactor)
                ModuleACP.FY = nbFactors - 1
            Else
                ModuleACP.FY = yFactor - 1
            End If
        Else
            If yFactor > nbFactors Then
                MsgBox("The vertical axis component is not calculated. The ACP will use the last component (component number " & nbFactors & ")", MsgBoxStyle.OkOnly)
                Dim oldFactor As String = CStr(ComboBox2.SelectedItem)
                Dim newFactor As String = "F" & nbFactors.ToString()
                yItem = newFactor
                report = report.Replace(oldFactor, newFactor)
                ModuleACP.FY = nbFactors - 1
            Else
                ModuleACP.FY = yFactor - 1
            End If
        End If
        yAxisLabel = yItem & " (" & Math.Round(ModuleACP.cumulvalprop(ModuleACP.FY), 2) & "%)"
        ' The scores on the two chosen factors become the x and y of each image point.
        For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
            scoreShapes(image) = "1;" & scores(ModuleACP.FX, image) & "|" & scores(ModuleACP.FY, image) & "|"
        Next

        ' CreateDirectory leaves existing folders as they are, so repeated runs keep earlier
        ' output folders.
        For Each folder As String In If(ModuleACP.LN = "FR", {"ACP", "Bordure", "Illustrations ACP", "Liaisons ACP", "Test ACP"}, {"PCA", "Border", "PCA background", "PCA links", "PCA test"})
            Directory.CreateDirectory(Module2.PathPROJET & "\" & folder)
        Next
        ' Report file and grid view
        If ModuleACP.LN = "FR" Then
            reportPath = Module2.PathPROJET & "\ACP.txt"
        Else
            reportPath = Module2.PathPROJET & "\PCA.txt"
        End If
        SaveFileDialog1.OverwritePrompt = True
        ' UnicodeEncoding writes UTF-16 with a byte-order mark and WriteAllText replaces any
        ' earlier report. The StreamReader below detects that mark when it reads the file back.
        unicode = New System.Text.UnicodeEncoding()
        File.WriteAllText(reportPath, report, unicode)
        My.Forms.Principal.DataGridView3.Columns.Clear()
        ' The grid gets 2n + 2 columns named "0", "1", ...; with n = 3 that is 8 columns, enough
        ' for a covariance row and its trailing tab.
        For column As Double = 0 To lastVariable + 2
            My.Forms.Principal.DataGridView3.Columns.Add(column.ToString(), column.ToString())
        Next
        For Each gridColumn As DataGridViewColumn In My.Forms.Principal.DataGridView3.Columns
            gridColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        Next
        My.Forms.Principal.DataGridView3.Columns(0).Width = 200
        ' Each report line is split at tabs into cells. A line with more cells than the grid has
        ' columns is cut to fit, and ReDim Preserve keeps the leading cells.
        reader = New StreamReader(reportPath)
        Do While Not reader.EndOfStream
            line = reader.ReadLine()
            cells = line.Split(ControlChars.Tab)
            If cells.Length > My.Forms.Principal.DataGridView3.Columns.Count Then ReDim Preserve cells(My.Forms.Principal.DataGridView3.Columns.Count - 1)
            My.Forms.Principal.DataGridView3.Rows.Add(cells)
        Loop
        reader.Close()

        ' K-means clustering of the scores
        clusters = New Integer(CInt(Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1)) {}
        If CheckBox3.Checked Then
            ' Accord takes one [x, y] array per image, built from the two displayed factors, so
            ' the clusters match what the map shows.
            points = New Double(CInt(Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1))() {}
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                points(image) = New Double() {scores(ModuleACP.FX, image), scores(ModuleACP.FY, image)}
            Next
            nbClusters = CInt(NumericUpDown1.Value)
            ModuleACP.k2 = nbClusters
            kmeansModel = New Accord.MachineLearning.KMeans(nbClusters)
            kmeansModel.Tolerance = 0.0000000001
            ' ComboBox6 picks the seeding: 0 uniform, 1 k-means++, 2 PAM build. Any other index
            ' leaves Accord's default.
            If ComboBox6.SelectedIndex = 0 Then
                kmeansModel.UseSeeding = Accord.MachineLearning.Seeding.Uniform
            End If
            If ComboBox6.SelectedIndex = 1 Then
                kmeansModel.UseSeeding = Accord.MachineLearning.Seeding.KMeansPlusPlus
            End If
            If ComboBox6.SelectedIndex = 2 Then
                kmeansModel.UseSeeding = Accord.MachineLearning.Seeding.PamBuild
            End If
            ' Learn fits the centroids, and Decide then gives each image the index, from 0 to k -
            ' 1, of its nearest centroid.
            clusterModel = kmeansModel.Learn(points)
            clusters = clusterModel.Decide(points)
        Else
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                clusters(image) = 1
            Next
        End If

        ' Image points layer
        SaveFileDialog1.Filter = Nothing
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.InitialDirectory = Module2.PathPROJET
        If ModuleACP.LN = "FR" Then
            ' The image layer is written as Images_EM.* in French or Images_MS.* in English. The
            ' layer-name test and the layer search further down look for these exact names.
            Module2.outputpath = Module2.PathPROJET & "\ACP\Images"
        Else
            Module2.outputpath = Module2.PathPROJET & "\PCA\Images"
        End If
        If ModuleACP.LN = "FR" Then
            shpPath = Module2.outputpath & "_EM.shp"
            dbfPath = Module2.outputpath & "_EM.dbf"
            shxPath = Module2.outputpath & "_EM.shx"
            mwdPath = Module2.outputpath & "_EM.mwd"
            mwxPath = Module2.outputpath & "_EM.mwx"
            prjPath = Module2.outputpath & "_EM.prj"
        Else
            shpPath = Module2.outputpath & "_MS.shp"
            dbfPath = Module2.outputpath & "_MS.dbf"
            shxPath = Module2.outputpath & "_MS.shx"
            mwdPath = Module2.outputpath & "_MS.mwd"
            mwxPath = Module2.outputpath & "_MS.mwx"
            prjPath = Module2.outputpath & "_MS.prj"
        End If
        ' The shared sfACP_P object is closed first so its files can be deleted. All six companion
        ' files are removed so that CreateNew starts from an empty layer.
        Module2.sfACP_P.Close()
        If File.Exists(shpPath) Then
            File.Delete(shpPath)
        End If
        If File.Exists(dbfPath) Then
            File.Delete(dbfPath)
        End If
        If File.Exists(shxPath) Then
            File.Delete(shxPath)
        End If
        If File.Exists(mwdPath) Then
            File.Delete(mwdPath)
        End If
        If File.Exists(mwxPath) Then
            File.Delete(mwxPath)
        End If
        If File.Exists(prjPath) Then
            File.Delete(prjPath)
        End If
        ' StartEditingShapes and StartEditingTable must come before any insert. The edits are
        ' committed by the StopEditing calls after all fields are filled.
        Module2.sfACP_P.CreateNew(shpPath, ShpfileType.SHP_POINT)
        Module2.sfACP_P.StartEditingShapes(True, Nothing)
        Module2.sfACP_P.StartEditingTable(Nothing)
        idField = New Field()
        codeField = New Field()
        If ModuleACP.LN = "FR" Then
            idField.Name = "ID_image"
            ' fieldpoint_I names the image-code field. It is also compared with source field names
            ' below so that field is not copied twice.
            Module2.fieldpoint_I = "CodeImage"
        Else
            idField.Name = "Image_ID"
            Module2.fieldpoint_I = "ImageCode"
        End If
        ' fieldpoint takes the last processed point code as text and is used here only to skip a
        ' source field with that name.
        Module2.fieldpoint = CStr(pointCode)
        codeField.Name = Module2.fieldpoint_I
        idField.Type = FieldType.INTEGER_FIELD
        codeField.Type = FieldType.INTEGER_FIELD
        ' With insertPos at 0, field 0 ends up as the image ID and field 1 as the image code. The
        ' writes below, the labels and the location match all read those positions.
        Module2.sfACP_P.EditInsertField(codeField, insertPos + 1, Nothing)
        Module2.sfACP_P.EditInsertField(idField, insertPos, Nothing)
        attrIndex = 0
        ' Each image becomes one point at its two scores. Field 0 gets the image number and field
        ' 1 gets the code of its first point, since attrIndex steps by n.
        For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
            pointShape = New Shape()
            pointShape.ShapeType = ShpfileType.SHP_POINT
            pointShape.CreateFromString(scoreShapes(image))
            Module2.sfACP_P.EditInsertShape(pointShape, image)
            Module2.sfACP_P.EditCellValue(0, image, image)
            Module2.sfACP_P.EditCellValue(1, image, ModuleACP.tab1I2_acp(attrIndex))
            attrIndex += Module2.sfpb.NumShapes
        Next
        ' Every other attribute of the point layer sfp is copied onto the image layer. The value
        ' comes from the first point of each image, at rows 0, n, 2n, ... The ID field and the two
        ' code names are skipped.
        For fieldIndex As Integer = 0 To Module2.sfp.NumFields - 1
            sourceField = New Field()
            sourceField = Module2.sfp.Field(fieldIndex)
            If sourceField.Name <> "ID" And sourceField.Name <> Module2.fieldpoint_I And sourceField.Name <> Module2.fieldpoint Then
                Module2.sfACP_P.EditInsertField(sourceField, Module2.sfACP_P.NumFields, Nothing)
                sourceRow = 0
                targetRow = 0
                For row As Integer = 0 To Module2.sfp.NumShapes - 1
                    Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, targetRow, Module2.sfp.CellValue(fieldIndex, sourceRow))
                    sourceRow += Module2.sfpb.NumShapes
                    targetRow += 1
                Next
            End If
        Next
        ' With the consensus, the iteration count is the number of rows whose first cell contains
        ' "Itération" (French) or "Iteration" (English). RowCount - 2 leaves out the grid's last
        ' row.
        If My.Forms.Chargement.RadioButton3.Checked Then
            rowCount = My.Forms.Principal.DataGridView1.Rows.Count
            iterationCount = 0
            For row As Integer = 0 To rowCount - 2
                cellText = CStr(My.Forms.Principal.DataGridView1.Item(0, row).Value)
                If ModuleACP.LN = "FR" Then
                    If cellText.IndexOf("Itération") >= 0 Then
                        iterationCount += 1
                    End If
                ElseIf cellText.IndexOf("Iteration") >= 0 Then
                    iterationCount += 1
                End If
            Next
            Module2.cpiter = iterationCount
            For column As Integer = 0 To My.Forms.Principal.DataGridView1.ColumnCount - 1
                gridField = New Field()
                gridField.Name = My.Forms.Principal.DataGridView1.Columns(column).Name
                gridField.Type = FieldType.DOUBLE_FIELD
                cellRow = 0
                If gridField.Name <> "ID" And gridField.Name <> Module2.fieldpoint_I And gridField.Name <> Module2.fieldpoint Then
                    Module2.sfACP_P.EditInsertField(gridField, Module2.sfACP_P.NumFields, Nothing)
                    ' The grid is read as blocks of images + 1 rows per iteration, and the block
                    ' of the last iteration is copied. With 3 iterations and 10 images, the first
                    ' row is 2·11 + 1 = 23 and rows 23 to 32 are copied in image order.
                    firstRow = CInt((Module2.cpiter - 1) * (Module2.sfp.NumShapes / Module2.sfpb.NumShapes + 1) + 1)
                    rowSpan = CInt(Module2.sfp.NumShapes / Module2.sfpb.NumShapes)
                    For row As Integer = firstRow To firstRow + rowSpan - 1
                        Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, cellRow, My.Forms.Principal.DataGridView1.Item(column, row).Value)
                        cellRow += 1
                    Next
                End If
            Next
        End If
        ' With an external reference, each other column is copied row by row from row 0, one grid
        ' row per image.
        If My.Forms.Chargement.RadioButton1.Checked Then
            For column As Integer = 0 To My.Forms.Principal.DataGridView1.ColumnCount - 1
                dataField = New Field()
                dataField.Name = My.Forms.Principal.DataGridView1.Columns(column).Name
                dataField.Type = FieldType.DOUBLE_FIELD
                If dataField.Name <> "ID" And dataField.Name <> Module2.fieldpoint_I And dataField.Name <> Module2.fieldpoint Then
                    Module2.sfACP_P.EditInsertField(dataField, Module2.sfACP_P.NumFields, Nothing)
                    For row As Integer = 0 To My.Forms.Principal.DataGridView1.RowCount - 1
                        Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, row, My.Forms.Principal.DataGridView1.Item(column, row).Value)
                    Next
                End If
            Next
        End If
        ' In interface modes 2 and 3, the scores on the first factors are added as fields F1 to
        ' F6. F4, F5 and F6 are added only when there are more than 3, 4 or 5 landmarks.
        If Module1.Interfacex = 2 Or Module1.Interfacex = 3 Then
            f1Field = New Field()
            f2Field = New Field()
            f3Field = New Field()
            f4Field = New Field()
            f5Field = New Field()
            f6Field = New Field()
            f1Field.Name = "F1"
            f2Field.Name = "F2"
            f3Field.Name = "F3"
            f4Field.Name = "F4"
            f5Field.Name = "F5"
            f6Field.Name = "F6"
            f1Field.Type = FieldType.DOUBLE_FIELD
            f2Field.Type = FieldType.DOUBLE_FIELD
            f3Field.Type = FieldType.DOUBLE_FIELD
            f4Field.Type = FieldType.DOUBLE_FIELD
            f5Field.Type = FieldType.DOUBLE_FIELD
            f6Field.Type = FieldType.DOUBLE_FIELD
            Module2.sfACP_P.EditInsertField(f1Field, Module2.sfACP_P.NumFields, Nothing)
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, scores(0, image))
            Next
            Module2.sfACP_P.EditInsertField(f2Field, Module2.sfACP_P.NumFields, Nothing)
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, scores(1, image))
            Next
            Module2.sfACP_P.EditInsertField(f3Field, Module2.sfACP_P.NumFields, Nothing)
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, scores(2, image))
            Next
            If Module2.sfpb.NumShapes > 3 Then
                Module2.sfACP_P.EditInsertField(f4Field, Module2.sfACP_P.NumFields, Nothing)
                For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                    Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, scores(3, image))
                Next
                If Module2.sfpb.NumShapes > 4 Then
                    Module2.sfACP_P.EditInsertField(f5Field, Module2.sfACP_P.NumFields, Nothing)
                    For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                        Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, scores(4, image))
                    Next
                    If Module2.sfpb.NumShapes > 5 Then
                        Module2.sfACP_P.EditInsertField(f6Field, Module2.sfACP_P.NumFields, Nothing)
                        For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                            Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, scores(5, image))
                        Next
                    End If
                End If
            End If
        End If
        ' The Cluster field is added last, so NumFields - 1 points at it. The hull builder and the
        ' category colouring both read that position.
        If CheckBox3.Checked Then
            clusterAttr = New Field()
            clusterAttr.Name = "Cluster"
            clusterAttr.Type = FieldType.STRING_FIELD
            Module2.sfACP_P.EditInsertField(clusterAttr, Module2.sfACP_P.NumFields, Nothing)
            For image As Double = 0 To Module2.sfp.NumShapes / Module2.sfpb.NumShapes - 1
                Module2.sfACP_P.EditCellValue(Module2.sfACP_P.NumFields - 1, image, clusters(image).ToString())
            Next
        End If
        Module2.sfACP_P.StopEditingTable(True, Nothing)
        Module2.sfACP_P.StopEditingShapes(True, True, Nothing)
        If Module2.sfACP_P.NumShapes > 0 Then
            ' Legend2 is bound to AxMap2's control before every Layers.Add in this procedure.
            My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
            ' The layer takes its file name, then " (0/N)" is appended. The reorder loops further
            ' down cut names at the last " (".
            imagesLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.sfACP_P, True, 2)
            My.Forms.Contrôle.Legend2.Map.LayerName(imagesLayer) = Path.GetFileNameWithoutExtension(Module2.sfACP_P.Filename)
            If ModuleACP.LN = "FR" Then
                ' sellayc is set only when the name is the expected Images_EM or Images_MS.
                If My.Forms.Contrôle.Legend2.Map.LayerName(imagesLayer) = "Images_EM" Then
                    Module1.sellayc = imagesLayer
                End If
            ElseIf My.Forms.Contrôle.Legend2.Map.LayerName(imagesLayer) = "Images_MS" Then
                Module1.sellayc = imagesLayer
            End If
            imagesLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(imagesLayer) & " (0/" & Module2.sfACP_P.NumShapes.ToString() & ")"
            My.Forms.Contrôle.Legend2.Map.LayerName(imagesLayer) = imagesLayerName
            My.Forms.Contrôle.Legend2.SelectedLayer = Module1.lay
            DirectCast(My.Forms.Contrôle.Legend2, Control).Refresh()
        End If
        ' Geographic image layer (type 3): the table of Images_EM, each image at its location
        If Module1.Interfacex = 3 Then
            ' In interface mode 3, the image table is cloned. For each image, every location in
            ' sfploc whose fieldpointID_loc value equals the image code in field 1 has its shape
            ' inserted at the image's index, and all attributes are copied. The result is saved as
            ' images_EG.shp and shown in Legend3 on AxMap3.
            Module2.sfploc2 = Module2.sfACP_P.Clone()
            For image As Integer = 0 To Module2.sfACP_P.NumShapes - 1
                For location As Integer = 0 To Module2.sfploc.NumShapes - 1
                    If Module2.sfploc.CellValue(Module2.fieldpointID_loc, location) = Module2.sfACP_P.CellValue(1, image) Then Module2.sfploc2.EditInsertShape(Module2.sfploc.Shape(location), image)
                Next
                For field As Integer = 0 To Module2.sfACP_P.NumFields - 1
                    Module2.sfploc2.EditCellValue(field, image, Module2.sfACP_P.CellValue(field, image))
                Next
            Next
            Module2.sfploc2.SaveAs(Module2.PathPROJET & If(ModuleACP.LN = "FR", "\Localisation", "\Location") & "\images_EG.shp")
            Module1.selshapefile2 = Module2.sfploc2
            Module1.selshapefile3 = Module2.sfACP_P
            My.Forms.Contrôle.Legend3.Map = CType(My.Forms.Principal.AxMap3.GetOcx(), MapWinGIS.Map)
            Module1.sellayb = My.Forms.Contrôle.Legend3.Layers.Add(Module2.sfploc2, True, 0)
            My.Forms.Contrôle.Legend3.Map.LayerName(Module1.sellayb) = "images_EG (0/" & Module2.sfploc2.NumShapes.ToString() & ")"
        End If

        ' Labels of the image points
        red = Module1.prop18.R
        green = Module1.prop18.G
        blue = Module1.prop18.B
        ' The colour from prop18 is converted through RGB to the UInteger that AddLabelEx takes.
        labelColor = Convert.ToUInt32(RGB(red, green, blue))
        For shapeIndex As Integer = 0 To Module2.sfACP_P.NumShapes - 1
            ' From here to the end of the procedure, On Error Resume Next is in force. Any
            ' statement that raises an error, in this loop or in any later step, is skipped and
            ' execution continues with the next statement.
            On Error Resume Next
            ' The text drawn is the image code in field 1, because the value read from labindex is
            ' replaced before use. The label sits at the centre of the point's extents, that is on
            ' the point, in layer 0, left-justified and unrotated.
            labelText = CStr(Module2.sfACP_P.CellValue(Module1.labindex, shapeIndex))
            labelXMin = Module2.sfACP_P.Shape(shapeIndex).Extents.xMin
            labelXMax = Module2.sfACP_P.Shape(shapeIndex).Extents.xMax
            labelYMin = Module2.sfACP_P.Shape(shapeIndex).Extents.yMin
            labelYMax = Module2.sfACP_P.Shape(shapeIndex).Extents.yMax
            labelX = (labelXMin + labelXMax) / 2
            labelY = (labelYMin + labelYMax) / 2
            labelRotation = 0
            labelText = CStr(Module2.sfACP_P.CellValue(1, shapeIndex))
            My.Forms.Principal.AxMap2.AddLabelEx(0, labelText, labelColor, labelX, labelY, tkHJustification.hjLeft, CDbl(labelRotation))
        Next
        ' The field combo boxes are emptied. Only interface mode 2 refills both with the image
        ' layer's field names and selects the first.
        If Module1.Interfacex = 1 Then
            My.Forms.Principal.ToolStripComboBox1.Items.Clear()
        End If
        If Module1.Interfacex = 2 Or Module1.Interfacex = 3 Then
            My.Forms.Principal.ToolStripComboBox1.Items.Clear()
            My.Forms.Principal.ToolStripComboBox2.Items.Clear()
        End If
        If Module1.Interfacex = 2 Then
            For fieldIndex As Integer = 0 To Module2.sfACP_P.NumFields - 1
                fieldName = Module2.sfACP_P.Field(fieldIndex).Name
                My.Forms.Principal.ToolStripComboBox1.Items.Add(fieldName)
                My.Forms.Principal.ToolStripComboBox2.Items.Add(fieldName)
            Next
            My.Forms.Principal.ToolStripComboBox1.SelectedIndex = 0
            My.Forms.Principal.ToolStripComboBox2.SelectedIndex = 0
        End If

        ' Axes layer
        layerExtents = Module2.sfACP_P.Extents
        xMax = layerExtents.xMax
        xMin = layerExtents.xMin
        yMax = layerExtents.yMax
        yMin = layerExtents.yMin
        axisShape = New Shape()
        Module2.outputpath = Module2.PathPROJET & "\Axes\Axes"
        shpPath = Module2.outputpath & ".shp"
        dbfPath = Module2.outputpath & ".dbf"
        shxPath = Module2.outputpath & ".shx"
        mwdPath = Module2.outputpath & ".mwd"
        mwxPath = Module2.outputpath & ".mwx"
        prjPath = Module2.outputpath & ".prj"
        Module2.axes.Close()
        If File.Exists(shpPath) Then
            File.Delete(shpPath)
        End If
        If File.Exists(dbfPath) Then
            File.Delete(dbfPath)
        End If
        If File.Exists(shxPath) Then
            File.Delete(shxPath)
        End If
        If File.Exists(mwdPath) Then
            File.Delete(mwdPath)
        End If
        If File.Exists(mwxPath) Then
            File.Delete(mwxPath)
        End If
        If File.Exists(prjPath) Then
            File.Delete(prjPath)
        End If
        Module2.axes.CreateNew(shpPath, ShpfileType.SHP_POLYLINE)
        Module2.axes.StartEditingShapes(True, Nothing)
        Module2.axes.StartEditingTable(Nothing)
        axisIdField = New Field()
        axisIdField.Name = "ID"
        axisIdField.Type = FieldType.INTEGER_FIELD
        nameField = New Field()
        If ModuleACP.LN = "FR" Then
            nameField.Name = "Nom"
            nameField.Type = FieldType.STRING_FIELD
        Else
            nameField.Name = "Name"
            nameField.Type = FieldType.STRING_FIELD
        End If
        Module2.axes.EditInsertField(axisIdField, 0, Nothing)
        Module2.axes.EditInsertField(nameField, 1, Nothing)
        spanX = xMax - xMin
        spanY = yMax - yMin
        axisXMax = xMax + spanX / 10
        axisXMin = xMin - spanX / 10
        axisYMax = yMax + spanY / 10
        axisYMin = yMin - spanY / 10
        ' The horizontal axis lies on y = 0 and the vertical one on x = 0, whether or not 0 falls
        ' inside the extents. Field 0 holds the axis number and field 1 its label with the
        ' percentage.
        axisString = "3;0;" & axisXMin.ToString() & "|0|" & axisXMax.ToString() & "|0|"
        axisShape.CreateFromString(axisString)
        Module2.axes.EditInsertShape(axisShape, 0)
        Module2.axes.EditCellValue(0, 0, 0)
        Module2.axes.EditCellValue(1, 0, xAxisLabel)
        axisString = "3;0;0|" & axisYMin.ToString() & "|0|" & axisYMax.ToString() & "|"
        yAxisShape = New Shape()
        yAxisShape.CreateFromString(axisString)
        ' The file is saved once with only the x axis, then saved again after the y axis is added,
        ' so the file on disk ends with both.
        Module2.axes.SaveAs(shpPath, Nothing)
        Module2.axes.EditInsertShape(yAxisShape, 1)
        Module2.axes.EditCellValue(0, 1, 1)
        Module2.axes.EditCellValue(1, 1, yAxisLabel)
        Module2.axes.StopEditingShapes(True, True, Nothing)
        Module2.axes.StopEditingTable(True, Nothing)
        Module2.axes.SaveAs(shpPath, Nothing)
        ' The axes are reopened from disk through pMyShapeFileaxes, and that object becomes the
        ' displayed layer.
        If Module2.axes.NumShapes > 0 Then
            Module2.pMyShapeFileaxes.Close()
            My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
            Module2.pMyShapeFileaxes.Open(shpPath, Nothing)
            axesLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.pMyShapeFileaxes, True, 2)
            My.Forms.Contrôle.Legend2.Map.LayerName(axesLayer) = Path.GetFileNameWithoutExtension(Module2.pMyShapeFileaxes.Filename)
            axesLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(axesLayer) & " (0/" & Module2.pMyShapeFileaxes.NumShapes.ToString() & ")"
            My.Forms.Contrôle.Legend2.Map.LayerName(axesLayer) = axesLayerName
            DirectCast(My.Forms.Contrôle.Legend2, Control).Refresh()
        End If

        ' Border layer
        borderShape = New Shape()
        If ModuleACP.LN = "FR" Then
            Module2.outputpath = Module2.PathPROJET & "\Bordure\Bordure"
        Else
            Module2.outputpath = Module2.PathPROJET & "\Border\Border"
        End If
        shpPath = Module2.outputpath & ".shp"
        dbfPath = Module2.outputpath & ".dbf"
        shxPath = Module2.outputpath & ".shx"
        mwdPath = Module2.outputpath & ".mwd"
        mwxPath = Module2.outputpath & ".mwx"
        prjPath = Module2.outputpath & ".prj"
        Module2.bordure.Close()
        If File.Exists(shpPath) Then
            File.Delete(shpPath)
        End If
        If File.Exists(dbfPath) Then
            File.Delete(dbfPath)
        End If
        If File.Exists(shxPath) Then
            File.Delete(shxPath)
        End If
        If File.Exists(mwdPath) Then
            File.Delete(mwdPath)
        End If
        If File.Exists(mwxPath) Then
            File.Delete(mwxPath)
        End If
        If File.Exists(prjPath) Then
            File.Delete(prjPath)
        End If
        ' The border is a polygon over the exact score extents, not over the extended axes.
        Module2.bordure.CreateNew(shpPath, ShpfileType.SHP_POLYGON)
        axisIdField.Name = "ID"
        axisIdField.Type = FieldType.INTEGER_FIELD
        Module2.bordure.EditInsertField(axisIdField, 0, Nothing)
        ' The ring runs (xMax,yMin), (xMin,yMin), (xMin,yMax), (xMax,yMax) and back to the start.
        ' That is clockwise and closed by repeating the first point, as shapefile outer rings
        ' expect.
        borderString = "5;0;" & xMax.ToString() & "|" & yMin.ToString() & "|" & xMin.ToString() & "|" & yMin.ToString() & "|" & xMin.ToString() & "|" & yMax.ToString() & "|" & xMax.ToString() & "|" & yMax.ToString() & "|" & xMax.ToString() & "|" & yMin.ToString() & "|"
        borderShape.CreateFromString(borderString)
        Module2.bordure.EditInsertShape(borderShape, 0)
        Module2.bordure.SaveAs(shpPath, Nothing)
        Module2.bordure.Categories.Item(0).DrawingOptions.LineTransparency = 0
        For category As Integer = 0 To Module2.bordure.Categories.Count - 1
            Module2.bordure.Categories.Item(category).DrawingOptions.FillTransparency = 0
        Next
        DirectCast(My.Forms.Principal.AxMap2, Control).Refresh()
        Module2.pMyShapeFilebord.Close()
        DirectCast(My.Forms.Contrôle.Legend2, Control).Update()
        My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
        Module2.pMyShapeFilebord.Open(shpPath, Nothing)
        borderLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.pMyShapeFilebord, True, 2)
        My.Forms.Contrôle.Legend2.Map.LayerName(borderLayer) = Path.GetFileNameWithoutExtension(Module2.pMyShapeFilebord.Filename)
        borderLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(borderLayer) & " (0/" & Module2.pMyShapeFilebord.NumShapes.ToString() & ")"
        My.Forms.Contrôle.Legend2.Map.LayerName(borderLayer) = borderLayerName
        ' The border is drawn as an outline only, with a line width of 2.
        Module2.pMyShapeFilebord.DefaultDrawingOptions.FillVisible = False
        Module2.pMyShapeFilebord.DefaultDrawingOptions.LineWidth = 2

        ' Shapes deformed towards the ends of the axes
        corners = New Double(3, 1) {}
        ' deformed holds 4n entries, one block of n per axis end. Row 0 holds the code, row 1 x
        ' and row 2 y, all as text.
        nbDeformed = Module2.sfpb.NumShapes * 4
        deformed = New String(2, nbDeformed) {}
        ' Axis ends: 0 = (xMin, 0) left, 1 = (0, yMax) top, 2 = (xMax, 0) right, 3 = (0, yMin)
        ' bottom. These indexes become the corner codes 0 to 3 that place the grids later.
        corners(0, 0) = xMin
        corners(0, 1) = 0
        corners(1, 0) = 0
        corners(1, 1) = yMax
        corners(2, 0) = xMax
        corners(2, 1) = 0
        corners(3, 0) = 0
        corners(3, 1) = yMin
        deformedIndex = 0
        If My.Forms.Chargement.RadioButton1.Checked Then
            For pos = 0 To 3
                cornerX = corners(pos, 0)
                cornerY = corners(pos, 1)
                vectorPos = 0
                ' Landmark k gets x = refX + cornerX·vecto(FX, 2k) + cornerY·vecto(FY, 2k) and y
                ' from column 2k + 1 the same way. A reference point (10, 5) at the left end
                ' (cornerX = -2, cornerY = 0) with FX entries 0.3 and -0.1 moves to (9.4, 5.2).
                For landmark As Integer = 0 To Module2.sfpb.NumShapes - 1
                    refPoint = ModuleACP.memocherch(landmark)
                    refX = Double.Parse(ModuleACP.tab1b_acp(2, refPoint))
                    refY = Double.Parse(ModuleACP.tab1b_acp(3, refPoint))
                    deformed(0, deformedIndex) = ModuleACP.tab1b_acp(0, refPoint)
                    deformed(1, deformedIndex) = CStr(refX + cornerX * ModuleACP.vecto(ModuleACP.FX, vectorPos) + cornerY * ModuleACP.vecto(ModuleACP.FY, vectorPos))
                    deformed(2, deformedIndex) = CStr(refY + cornerX * ModuleACP.vecto(ModuleACP.FX, vectorPos + 1) + cornerY * ModuleACP.vecto(ModuleACP.FY, vectorPos + 1))
                    deformedIndex += 1
                    vectorPos += 2
                Next
            Next
        End If
        ' The consensus branch repeats the same formula. It also reads the reference landmarks
        ' from tab1b_acp through memocherch.
        If My.Forms.Chargement.RadioButton3.Checked Then
            For pos = 0 To 3
                cornerX = corners(pos, 0)
                cornerY = corners(pos, 1)
                vectorPos = 0
                For landmark As Integer = 0 To Module2.sfpb.NumShapes - 1
                    refPoint = ModuleACP.memocherch(landmark)
                    refX = Double.Parse(ModuleACP.tab1b_acp(2, refPoint))
                    refY = Double.Parse(ModuleACP.tab1b_acp(3, refPoint))
                    deformed(0, deformedIndex) = ModuleACP.tab1b_acp(0, refPoint)
                    deformed(1, deformedIndex) = CStr(refX + cornerX * ModuleACP.vecto(ModuleACP.FX, vectorPos) + cornerY * ModuleACP.vecto(ModuleACP.FY, vectorPos))
                    deformed(2, deformedIndex) = CStr(refY + cornerX * ModuleACP.vecto(ModuleACP.FX, vectorPos + 1) + cornerY * ModuleACP.vecto(ModuleACP.FY, vectorPos + 1))
                    deformedIndex += 1
                    vectorPos += 2
                Next
            Next
        End If
        ' In refPoints and targetPoints, row 0 holds x, row 1 y and row 2 the code, with n + 1
        ' columns.
        refPoints = New Double(3, Module2.sfpb.NumShapes) {}
        targetPoints = New Double(3, Module2.sfpb.NumShapes) {}
        cornerIndex = 0
        gridCellCount = 0
        illustrCellCount = 0
        deformedPos = 0
        pointCounter = 0
        ' The link layer is recreated in memory with an empty path. Links are added to it further
        ' down and written with SaveAs.
        Module1.result = Module2.shapillustgraph.Close()
        Module1.result = Module2.shapillustgraph.CreateNew("", ShpfileType.SHP_POLYLINE)
        linkIndex = 0
        ' deformedPos carries on across passes, so axis end c reads deformed entries c·n to c·n +
        ' n - 1.
        Do
            pointCount = 0
            pointCounter = 0
            Do
                targetPoints(0, pointCount) = Double.Parse(deformed(1, deformedPos))
                targetPoints(1, pointCount) = Double.Parse(deformed(2, deformedPos))
                targetPoints(2, pointCount) = Double.Parse(deformed(0, deformedPos))
                deformedPos += 1
                pointCount += 1
                pointCounter += 1
            Loop While pointCounter <> Module2.sfpb.NumShapes
            ' The reference landmarks are put in the same order as the target codes by matching
            ' the code text. refCount moves on at every match, so a code listed twice in tab1b_acp
            ' shifts every later entry.
            refCount = 0
            For pos = 0 To Module2.sfpb.NumShapes - 1
                codeText = CStr(targetPoints(2, pos))
                For refRow As Integer = 0 To Module2.sfpb.NumShapes - 1
                    If ModuleACP.tab1b_acp(0, refRow) = codeText Then
                        refPoints(0, refCount) = Double.Parse(ModuleACP.tab1b_acp(2, refRow))
                        refPoints(1, refCount) = Double.Parse(ModuleACP.tab1b_acp(3, refRow))
                        refPoints(2, refCount) = Double.Parse(ModuleACP.tab1b_acp(0, refRow))
                        refCount += 1
                    End If
                Next
            Next
            nbPoints = pointCount

            ' Thin plate system solved by Gaussian elimination
            Module2.delta = New Double(nbPoints, 2) {}
            Module2.param = 1
            For point As Long = 0 To nbPoints - 1
                Module2.delta(point, 0) = targetPoints(0, point) - refPoints(0, point)
                Module2.delta(point, 1) = targetPoints(1, point) - refPoints(1, point)
            Next
            ' distances holds the Euclidean distance between every pair of reference landmarks.
            ' The system solved is Σj coef_j·|p_i - p_j| = delta_i for each landmark i, with no
            ' affine terms.
            distances = New Double(nbPoints, nbPoints) {}
            Module2.dist2 = New Double(nbPoints, nbPoints) {}
            For point As Long = 0 To nbPoints - 1
                px = refPoints(0, point)
                py = refPoints(1, point)
                For other As Long = 0 To nbPoints - 1
                    deltaX = px - refPoints(0, other)
                    deltaY = py - refPoints(1, other)
                    distance = (deltaX * deltaX + deltaY * deltaY) ^ 0.5
                    distances(point, other) = distance
                Next
            Next
            ' The diagonal is zero, so entry (0,0) can't be the first pivot. Rows 0 and 1 of the
            ' matrix and of delta are swapped through dist2, tmpX and tmpY, and swapping equations
            ' leaves the solution unchanged. Points (0,0) and (3,4) give [[0,5],[5,0]], which
            ' becomes [[5,0],[0,5]].
            For col As Long = 0 To nbPoints - 1
                Module2.dist2(0, col) = distances(0, col)
            Next
            tmpX = Module2.delta(0, 0)
            tmpY = Module2.delta(0, 1)
            For col As Long = 0 To nbPoints - 1
                distances(0, col) = distances(1, col)
                distances(1, col) = Module2.dist2(0, col)
            Next
            Module2.delta(0, 0) = Module2.delta(1, 0)
            Module2.delta(1, 0) = tmpX
            Module2.delta(0, 1) = Module2.delta(1, 1)
            Module2.delta(1, 1) = tmpY
            pivotRow = 0
            pivotCol = 0
            ' Forward elimination without further row exchanges. For each pivot, every lower row
            ' loses factor times the pivot row, and the same step is applied to both delta
            ' columns, leaving the matrix upper-triangular.
            For step1 As Long = 0 To nbPoints - 1
                For row As Long = pivotRow + 1 To nbPoints - 1
                    factor = distances(row, pivotCol) / distances(pivotRow, pivotCol)
                    For col As Long = 0 To nbPoints - 1
                        distances(row, col) = distances(row, col) - factor * distances(pivotRow, col)
                    Next
                    Module2.delta(row, 0) = Module2.delta(row, 0) - factor * Module2.delta(pivotRow, 0)
                    Module2.delta(row, 1) = Module2.delta(row, 1) - factor * Module2.delta(pivotRow, 1)
                Next
                pivotRow += 1
                pivotCol += 1
            Next
            ' Back substitution. The last unknown is its right-hand side over the last diagonal
            ' entry. lastCol first bounds the sum to the columns right of the current row, then,
            ' decremented, points at that row's diagonal. After the swap above, [[5,0],[0,5]]
            ' gives coef1 = d1/5 and coef0 = (d0 - 0·coef1)/5.
            coefX = New Double(nbPoints) {}
            coefY = New Double(nbPoints) {}
            lastCol = nbPoints - 1
            coefX(nbPoints - 1) = Module2.delta(nbPoints - 1, 0) / distances(nbPoints - 1, nbPoints - 1)
            coefY(nbPoints - 1) = Module2.delta(nbPoints - 1, 1) / distances(nbPoints - 1, nbPoints - 1)
            For row As Long = nbPoints - 2 To 0 Step -1
                coefX(row) = Module2.delta(row, 0)
                coefY(row) = Module2.delta(row, 1)
                sumCoefX = 0
                sumCoefY = 0
                For pos = nbPoints - 1 To lastCol Step -1
                    sumCoefX += distances(row, pos) * coefX(pos)
                    sumCoefY += distances(row, pos) * coefY(pos)
                Next
                lastCol -= 1
                coefX(row) = (coefX(row) - sumCoefX) / distances(row, lastCol)
                coefY(row) = (coefY(row) - sumCoefY) / distances(row, lastCol)
            Next
            ' Both coefficient sets are multiplied by ModuleACP.paramacp before they are passed to
            ' interpol.
            For pos = 0 To nbPoints - 1
                coefX(pos) = coefX(pos) * ModuleACP.paramacp
                coefY(pos) = coefY(pos) * ModuleACP.paramacp
            Next

            ' Grid deformed at this end of the axes
            maxCoords = 0
            gridFile = New Shapefile()
            If ModuleACP.LN = "FR" Then
                ' The source grid is opened from the Grilles or Grids folder on every pass and
                ' closed at the end of the pass.
                gridFile.Open(Module2.PathPROJET & "\Grilles\Grille_ACP_G.shp", Nothing)
            Else
                gridFile.Open(Module2.PathPROJET & "\Grids\PCA_Grid_G.shp", Nothing)
            End If
            If gridFile.NumShapes > 0 Then
                For cell As Integer = 0 To gridFile.NumShapes - 1
                    gridFile.QuickPoints(cell, nbQuickPoints)
                    If nbQuickPoints > maxCoords Then
                        maxCoords = nbQuickPoints
                    End If
                Next
            End If
            maxCoords = maxCoords * 2
            maxCoords = maxCoords + 5
            gridCount = 0
            Module2.tab10cs = New Double(maxCoords, gridFile.NumShapes) {}
            Module2.tab1ics = New Double(gridFile.NumShapes) {}
            If gridFile.NumShapes > 0 Then
                For cell As Integer = 0 To gridFile.NumShapes - 1
                    Module2.s = gridFile.Shape(cell)
                    ' A serialized shape has its coordinates after the last ";" as "x|y|x|y|".
                    ' Splitting on "|" leaves an empty last item, so the point count is (items -
                    ' 1)/2; "1|2|3|4|" has 5 items and so 2 points. Row 1 holds field 0, row 2 the
                    ' count, and rows from 3 the x and y values in turn.
                    Module2.posdeb = InStrRev(Module2.s.SerializeToString(), ";")
                    Module2.ch = Module2.s.SerializeToString()
                    coordLength = Len(Module2.ch) - Module2.posdeb
                    Module2.coord = Mid(Module2.ch, Module2.posdeb + 1, coordLength)
                    cellId = CDbl(gridFile.CellValue(0, cell))
                    cellNumber = CDbl(gridFile.CellValue(-1, cell))
                    Module2.tab1ics(gridCount) = cellNumber
                    Module2.tab10cs(1, gridCount) = cellId
                    coords = Module2.coord.Split("|"c)
                    nbCoords = (coords.Length - 1) / 2
                    Module2.tab10cs(2, gridCount) = nbCoords
                    lastCoord = CInt(2 + nbCoords * 2)
                    coordIndex = 0
                    For coordRow As Integer = 3 To lastCoord
                        Module2.tab10cs(coordRow, gridCount) = CDbl(coords(coordIndex))
                        coordIndex += 1
                    Next
                    gridCount += 1
                Next
            End If
            ' Allocated on the first pass only. interpol1cs has 4·gridCount + 1 columns filled
            ' pass after pass at gridCellCount, so axis end c owns columns c·gridCount to
            ' (c+1)·gridCount - 1, and the last column stays zero.
            If cornerIndex = 0 Then
                Module2.indobcs = New Double(maxCoords, gridCount) {}
                Module2.interpol1cs = New Double(maxCoords, gridCount * 4) {}
            End If
            objectCount = 0
            If gridFile.NumShapes > 0 Then
                For idx = 0 To gridCount - 1
                    Module2.indobcs(1, objectCount) = Module2.tab10cs(1, idx)
                    Module2.indobcs(2, objectCount) = Module2.tab10cs(2, idx)
                    lastCoord = CInt(2 + Module2.indobcs(2, objectCount) * 2)
                    For coordRow As Integer = 3 To lastCoord
                        Module2.indobcs(coordRow, objectCount) = Module2.tab10cs(coordRow, idx)
                    Next
                    objectCount += 1
                Next
            End If
            If gridFile.NumShapes > 0 Then
                Module2.transfert = New Double(maxCoords, objectCount) {}
                ' interpol receives the coefficients, the reference landmarks, the cell
                ' coordinates, the counts and the axis-end index as text. Row 0 of its result,
                ' copied next, is what the per-end loops further down compare with the corner
                ' codes, so they rely on that row carrying the index passed in. Row 1 takes
                ' individu2.
                Module2.transfert = interpol(coefX, coefY, refPoints, Module2.indobcs, nbPoints, objectCount, maxCoords, CStr(cornerIndex))
                For obj As Long = 0 To objectCount - 1
                    Module2.interpol1cs(0, gridCellCount) = Module2.transfert(0, obj)
                    Module2.interpol1cs(1, gridCellCount) = Module2.individu2
                    Module2.interpol1cs(2, gridCellCount) = Module2.transfert(2, obj)
                    lastCoordL = CLng(2 + Module2.transfert(2, obj) * 2)
                    For coordRow As Long = 3 To lastCoordL
                        Module2.interpol1cs(coordRow, gridCellCount) = Module2.transfert(coordRow, obj)
                    Next
                    gridCellCount += 1
                Next
                Module2.transfert = Nothing
            End If
            Module2.tab10cs = Nothing
            Module2.tab1ics = Nothing
            gridFile.Close()

            ' Background illustrations deformed at this end of the axes
            If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
                illustrCount = 0
                Module2.tab10cs2 = New Double(Module2.dimtab1cs2, Module2.sfsc2.NumShapes) {}
                Module2.tab1ics2 = New Double(Module2.sfsc2.NumShapes) {}
                For cell As Integer = 0 To Module2.sfsc2.NumShapes - 1
                    Module2.s = Module2.sfsc2.Shape(cell)
                    Module2.posdeb = InStrRev(Module2.s.SerializeToString(), ";")
                    Module2.ch = Module2.s.SerializeToString()
                    coordLength = Len(Module2.ch) - Module2.posdeb
                    Module2.coord = Mid(Module2.ch, Module2.posdeb + 1, coordLength)
                    cellId = CDbl(Module2.sfsc2.CellValue(0, cell))
                    cellNumber = CDbl(Module2.sfsc2.CellValue(-1, cell))
                    Module2.tab1ics2(illustrCount) = cellNumber
                    Module2.tab10cs2(1, illustrCount) = cellId
                    coords = Module2.coord.Split("|"c)
                    nbCoords = (coords.Length - 1) / 2
                    Module2.tab10cs2(2, illustrCount) = nbCoords
                    lastCoord = CInt(2 + nbCoords * 2)
                    coordIndex = 0
                    For coordRow As Integer = 3 To lastCoord
                        Module2.tab10cs2(coordRow, illustrCount) = CDbl(coords(coordIndex))
                        coordIndex += 1
                    Next
                    illustrCount += 1
                Next
                If cornerIndex = 0 Then
                    Module2.indobcs2 = New Double(Module2.dimtab1cs2, illustrCount) {}
                    Module2.interpol1cs2 = New Double(Module2.dimtab1cs2, illustrCount * 4) {}
                End If
                objectCount = 0
                For idx = 0 To illustrCount - 1
                    Module2.indobcs2(1, objectCount) = Module2.tab10cs2(1, idx)
                    Module2.indobcs2(2, objectCount) = Module2.tab10cs2(2, idx)
                    lastCoord = CInt(2 + Module2.indobcs2(2, objectCount) * 2)
                    For coordRow As Integer = 3 To lastCoord
                        Module2.indobcs2(coordRow, objectCount) = Module2.tab10cs2(coordRow, idx)
                    Next
                    objectCount += 1
                Next
                Module2.transfert = New Double(Module2.dimtab1cs2, objectCount) {}
                Module2.transfert = interpol(coefX, coefY, refPoints, Module2.indobcs2, nbPoints, objectCount, Module2.dimtab1cs2, CStr(cornerIndex))
                For obj As Long = 0 To objectCount - 1
                    Module2.interpol1cs2(0, illustrCellCount) = Module2.transfert(0, obj)
                    Module2.interpol1cs2(1, illustrCellCount) = Module2.individu2
                    Module2.interpol1cs2(2, illustrCellCount) = Module2.transfert(2, obj)
                    lastCoordL = CLng(2 + Module2.transfert(2, obj) * 2)
                    For coordRow As Long = 3 To lastCoordL
                        Module2.interpol1cs2(coordRow, illustrCellCount) = Module2.transfert(coordRow, obj)
                    Next
                    illustrCellCount += 1
                Next
                Module2.transfert = Nothing
                Module2.tab10cs2 = Nothing
                Module2.tab1ics2 = Nothing
            End If
            coords = Nothing

            ' Links between landmarks at this end of the axes
            If CheckBox1.Checked And CheckBox1.Enabled Then
                If My.Forms.Chargement.ListBox3.Items.Count > 0 Then
                    modelPos = 0
                    ' Maps each point code of each link in modelgraph to a column of
                    ' targetPoints: the memocherch value with the consensus, the landmark
                    ' index with an external reference. Column 0 of each link keeps its point
                    ' count.
                    For pos = 0 To Module2.li - 1
                        modelPos = 1
                        Module2.illustrgraph(pos, 0) = Module2.modelgraph(pos, 0)
                        For linkPointIndex As Integer = 1 To Module2.modelgraph(pos, 0)
                            modelPoint = CStr(Module2.modelgraph(pos, modelPos))
                            For landmark As Integer = 0 To Module2.sfpb.NumShapes - 1
                                If ModuleACP.moyajust(ModuleACP.memocherch(landmark), 0) = modelPoint Then
                                    Module2.illustrgraph(pos, linkPointIndex) = ModuleACP.memocherch(landmark)
                                ElseIf My.Forms.Chargement.RadioButton1.Checked AndAlso ModuleACP.tab1b_acp(0, ModuleACP.memocherch(landmark)) = modelPoint Then
                                    Module2.illustrgraph(pos, linkPointIndex) = landmark
                                End If
                            Next
                            modelPos += 1
                        Next
                    Next
                    ' IMGliaisACP has one column per link per axis end: the li links of end 0
                    ' first, then those of end 1, and so on. Row 0 holds the end, row 1 li, row 2
                    ' the point count, then x and y pairs of the deformed landmarks before any
                    ' scaling or shift.
                    linkedCount = 0
                    For pos = 0 To Module2.li - 1
                        linkPointCount = Module2.modelgraph(pos, 0)
                        Module2.IMGliaisACP(0, linkIndex) = cornerIndex
                        Module2.IMGliaisACP(1, linkIndex) = Module2.li
                        Module2.IMGliaisACP(2, linkIndex) = linkPointCount
                        linkCoordPos = 3
                        For linkPointIndex As Integer = 1 To linkPointCount
                            Module2.IMGliaisACP(linkCoordPos, linkIndex) = targetPoints(0, Module2.illustrgraph(pos, linkPointIndex))
                            Module2.IMGliaisACP(linkCoordPos + 1, linkIndex) = targetPoints(1, Module2.illustrgraph(pos, linkPointIndex))
                            linkedCount += 1
                            linkCoordPos += 2
                        Next
                        linkIndex += 1
                    Next
                End If
            End If
            ' The pass repeats once per axis end, four times in all.
            cornerIndex += 1
        Loop While cornerIndex <> 4

        ' Scaling of the deformed grids
        cellPos = 0
        illustrPos = 0
        centers = New String(1, gridCellCount) {}
        pointTotal = 0
        ' The grids are scaled to 15% of the size of the score space. Both sizes are the mean
        ' of the x and y spans. An x span of 4 and a y span of 2 give 3; a grid 10 by 10 gives
        ' 10, so the factor is 0.045.
        spaceSize = (xMax - xMin + (yMax - yMin)) / 2
        gridSize = (ModuleACP.xmax_G_ACP - ModuleACP.xmin_G_ACP + (ModuleACP.ymax_G_ACP - ModuleACP.ymin_G_ACP)) / 2
        scaleFactor = 0.15 * spaceSize / gridSize
        cellPos = 0
        ' Only the first five coordinate pairs of each cell are scaled, which covers a closed
        ' four-corner cell. Scaling is about the origin, not the grid centre; the shifts that
        ' follow move each grid into place. The loop also runs over the zero column at the end.
        For idx = 0 To gridCount * 4
            coordPos = 3
            For corner As Integer = 0 To 4
                Module2.interpol1cs(coordPos, cellPos) = Module2.interpol1cs(coordPos, cellPos) * scaleFactor
                Module2.interpol1cs(coordPos + 1, cellPos) = Module2.interpol1cs(coordPos + 1, cellPos) * scaleFactor
                coordPos += 2
            Next
            cellPos += 1
        Next
        cellStart = 0
        linkPos = 0
        linkCoord = 0
        If CheckBox1.Checked And CheckBox1.Enabled Then
            ' The link columns, four blocks of li, are scaled by the same factor so they stay
            ' aligned with their grids.
            For corner As Integer = 0 To 3
                For link As Long = 0 To Module2.li - 1
                    linkCoord = 3
                    For linkPointIndex As Double = 0 To Module2.IMGliaisACP(2, linkPos) - 1
                        Module2.IMGliaisACP(linkCoord, linkPos) = Module2.IMGliaisACP(linkCoord, linkPos) * scaleFactor
                        Module2.IMGliaisACP(linkCoord + 1, linkPos) = Module2.IMGliaisACP(linkCoord + 1, linkPos) * scaleFactor
                        linkCoord += 2
                    Next
                    linkPos += 1
                Next
            Next
        End If
        If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
            illustrPos = 0
            ' Each background shape is scaled over its own point count, read from row 2.
            For idx = 0 To illustrCount * 4
                coordPos2 = 3
                For coordNumber As Long = 0 To Long.Parse(CStr(Module2.interpol1cs2(2, idx)))
                    Module2.interpol1cs2(coordPos2, illustrPos) = Module2.interpol1cs2(coordPos2, illustrPos) * scaleFactor
                    Module2.interpol1cs2(coordPos2 + 1, illustrPos) = Module2.interpol1cs2(coordPos2 + 1, illustrPos) * scaleFactor
                    coordPos2 += 2
                Next
                illustrPos += 1
            Next
            illustrStart = 0
        End If

        ' Grid at the left end of the horizontal axis
        cornerCode = "0"
        ' The Do While loops walk the corner-0 block from its first column and stop at the first
        ' column with another row-0 value, since the blocks lie in order. minValue and maxValue
        ' gather x values, and their difference is rangeLeft.
        minValue = 99999999999999.0
        maxValue = -1.0E+16
        cellPos = cellStart
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                If Module2.interpol1cs(coordPos, cellPos) < minValue Then
                    minValue = Module2.interpol1cs(coordPos, cellPos)
                End If
                If Module2.interpol1cs(coordPos, cellPos) > maxValue Then
                    maxValue = Module2.interpol1cs(coordPos, cellPos)
                End If
            Next
            cellPos += 1
        Loop
        rangeLeft = maxValue - minValue
        cellPos = cellStart
        ' A cell centre is the mean of its first four points, the fifth repeating the first. meanX
        ' and meanY, the mean of the cell centres, are computed only here and reused for all four
        ' ends.
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            sumCenterX = 0
            sumCenterY = 0
            For corner As Integer = 0 To 3
                sumCenterX += Module2.interpol1cs(coordPos, cellPos)
                sumCenterY += Module2.interpol1cs(coordPos + 1, cellPos)
                pointTotal += 1
                coordPos += 2
            Next
            centers(0, cellPos) = CStr(sumCenterX / 4)
            centers(1, cellPos) = CStr(sumCenterY / 4)
            cellPos += 1
        Loop
        sumCenterX = 0
        sumCenterY = 0
        For cell As Integer = 0 To cellPos - 1
            sumCenterX += CDbl(centers(0, cell))
            sumCenterY += CDbl(centers(1, cell))
        Next
        meanX = sumCenterX / cellPos
        meanY = sumCenterY / cellPos
        ' The left grid moves so its centre sits at axisXMin - rangeLeft/2 across and 0 up. With
        ' axisXMin = -2.5, rangeLeft = 0.6 and meanX = 0.1, shiftLeft is -2.9 and the centre lands
        ' at -2.8, just past the end of the axis.
        shiftX = axisXMin - meanX
        shiftY = 0 - meanY
        cellPos = cellStart
        shiftLeft = shiftX - rangeLeft / 2
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                Module2.interpol1cs(coordPos, cellPos) = Module2.interpol1cs(coordPos, cellPos) + shiftLeft
                Module2.interpol1cs(coordPos + 1, cellPos) = Module2.interpol1cs(coordPos + 1, cellPos) + shiftY
                coordPos += 2
            Next
            cellPos += 1
        Loop
        ' The corner-0 links get the same shift. The Do While stops at the first link column of
        ' another end, since corner-0 links come first.
        If CheckBox1.Checked And CheckBox1.Enabled And My.Forms.Chargement.ListBox3.Items.Count > 0 Then
            linkPos = 0
            Do While Module2.IMGliaisACP(0, linkPos) = 0
                linkCoord = 3
                For linkPointIndex As Double = 0 To Module2.IMGliaisACP(2, linkPos) - 1
                    Module2.IMGliaisACP(linkCoord, linkPos) = Module2.IMGliaisACP(linkCoord, linkPos) + shiftLeft
                    Module2.IMGliaisACP(linkCoord + 1, linkPos) = Module2.IMGliaisACP(linkCoord + 1, linkPos) + shiftY
                    linkCoord += 2
                Next
                linkPos += 1
            Loop
        End If
        ' Background shapes of end 0 get the same shift, again as one run from the start of
        ' interpol1cs2.
        If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
            illustrPos = illustrStart
            Do While Module2.interpol1cs2(0, illustrPos) = CDbl(cornerCode)
                coordPos2 = 3
                For coordNumber As Long = 0 To Long.Parse(CStr(Module2.interpol1cs2(2, illustrPos)))
                    Module2.interpol1cs2(coordPos2, illustrPos) = Module2.interpol1cs2(coordPos2, illustrPos) + shiftLeft
                    Module2.interpol1cs2(coordPos2 + 1, illustrPos) = Module2.interpol1cs2(coordPos2 + 1, illustrPos) + shiftY
                    coordPos2 += 2
                Next
                illustrPos += 1
            Loop
        End If

        ' Grid at the right end of the horizontal axis
        cellStart = CInt(cellStart + 2 * gridCount)
        illustrStart = CInt(illustrStart + 2 * illustrCount)
        cornerCode = "2"
        cellPos = cellStart
        illustrPos = illustrStart
        minValue = 99999999999999.0
        maxValue = -1.0E+16
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                If Module2.interpol1cs(coordPos, cellPos) < minValue Then
                    minValue = Module2.interpol1cs(coordPos, cellPos)
                End If
                If Module2.interpol1cs(coordPos, cellPos) > maxValue Then
                    maxValue = Module2.interpol1cs(coordPos, cellPos)
                End If
            Next
            cellPos += 1
        Loop
        rangeRight = maxValue - minValue
        cellPos = cellStart
        shiftX = axisXMax - meanX
        shiftY = 0 - meanY
        cellPos = cellStart
        ' The right grid's centre goes to axisXMax + rangeRight/2 across and 0 up, mirroring the
        ' left one.
        shiftRight = shiftX + rangeRight / 2
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                Module2.interpol1cs(coordPos, cellPos) = Module2.interpol1cs(coordPos, cellPos) + shiftRight
                Module2.interpol1cs(coordPos + 1, cellPos) = Module2.interpol1cs(coordPos + 1, cellPos) + shiftY
                coordPos += 2
            Next
            cellPos += 1
        Loop
        If CheckBox1.Checked And CheckBox1.Enabled And My.Forms.Chargement.ListBox3.Items.Count > 0 Then
            ' Every link column tagged 2 gets the right-end shift.
            For linkRow As Integer = 0 To CInt(4 * Module2.li - 1)
                If Module2.IMGliaisACP(0, linkRow) = 2 Then
                    Do While Module2.IMGliaisACP(0, linkRow) = 2
                        linkCoord = 3
                        For linkPointIndex As Double = 0 To Module2.IMGliaisACP(2, linkRow) - 1
                            Module2.IMGliaisACP(linkCoord, linkRow) = Module2.IMGliaisACP(linkCoord, linkRow) + shiftRight
                            Module2.IMGliaisACP(linkCoord + 1, linkRow) = Module2.IMGliaisACP(linkCoord + 1, linkRow) + shiftY
                            linkCoord += 2
                        Next
                        linkRow += 1
                    Loop
                End If
            Next
        End If
        If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
            Do While Module2.interpol1cs2(0, illustrPos) = CDbl(cornerCode)
                coordPos2 = 3
                For coordNumber As Long = 0 To Long.Parse(CStr(Module2.interpol1cs2(2, illustrPos)))
                    Module2.interpol1cs2(coordPos2, illustrPos) = Module2.interpol1cs2(coordPos2, illustrPos) + shiftRight
                    Module2.interpol1cs2(coordPos2 + 1, illustrPos) = Module2.interpol1cs2(coordPos2 + 1, illustrPos) + shiftY
                    coordPos2 += 2
                Next
                illustrPos += 1
            Loop
        End If

        ' Grid at the top end of the vertical axis
        cellStart = CInt(gridCount)
        illustrStart = CInt(illustrCount)
        cornerCode = "1"
        cellPos = cellStart
        illustrPos = illustrStart
        minValue = 99999999999999.0
        maxValue = -1.0E+16
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                If Module2.interpol1cs(coordPos + 1, cellPos) < minValue Then
                    minValue = Module2.interpol1cs(coordPos + 1, cellPos)
                End If
                If Module2.interpol1cs(coordPos + 1, cellPos) > maxValue Then
                    maxValue = Module2.interpol1cs(coordPos + 1, cellPos)
                End If
            Next
            cellPos += 1
        Loop
        rangeTop = maxValue - minValue
        cellPos = cellStart
        shiftX = 0 - meanX
        shiftY = axisYMax - meanY
        cellPos = cellStart
        shiftTop = shiftY + rangeTop / 2
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                Module2.interpol1cs(coordPos, cellPos) = Module2.interpol1cs(coordPos, cellPos) + shiftX
                Module2.interpol1cs(coordPos + 1, cellPos) = Module2.interpol1cs(coordPos + 1, cellPos) + shiftTop
                coordPos += 2
            Next
            cellPos += 1
        Loop
        If CheckBox1.Checked And CheckBox1.Enabled And My.Forms.Chargement.ListBox3.Items.Count > 0 Then
            For linkRow As Integer = 0 To CInt(4 * Module2.li - 1)
                If Module2.IMGliaisACP(0, linkRow) = 1 Then
                    Do While Module2.IMGliaisACP(0, linkRow) = 1
                        linkCoord = 3
                        For linkPointIndex As Double = 0 To Module2.IMGliaisACP(2, linkRow) - 1
                            Module2.IMGliaisACP(linkCoord, linkRow) = Module2.IMGliaisACP(linkCoord, linkRow) + shiftX
                            Module2.IMGliaisACP(linkCoord + 1, linkRow) = Module2.IMGliaisACP(linkCoord + 1, linkRow) + shiftTop
                            linkCoord += 2
                        Next
                        linkRow += 1
                    Loop
                End If
            Next
        End If
        If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
            Do While Module2.interpol1cs2(0, illustrPos) = CDbl(cornerCode)
                coordPos2 = 3
                For coordNumber As Long = 0 To Long.Parse(CStr(Module2.interpol1cs2(2, illustrPos)))
                    Module2.interpol1cs2(coordPos2, illustrPos) = Module2.interpol1cs2(coordPos2, illustrPos) + shiftX
                    Module2.interpol1cs2(coordPos2 + 1, illustrPos) = Module2.interpol1cs2(coordPos2 + 1, illustrPos) + shiftTop
                    coordPos2 += 2
                Next
                illustrPos += 1
            Loop
        End If

        ' Grid at the bottom end of the vertical axis
        cellStart = CInt(3 * gridCount)
        illustrStart = CInt(3 * illustrCount)
        cornerCode = "3"
        cellPos = cellStart
        illustrPos = illustrStart
        minValue = 99999999999999.0
        maxValue = -1.0E+16
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                If Module2.interpol1cs(coordPos + 1, cellPos) < minValue Then
                    minValue = Module2.interpol1cs(coordPos + 1, cellPos)
                End If
                If Module2.interpol1cs(coordPos + 1, cellPos) > maxValue Then
                    maxValue = Module2.interpol1cs(coordPos + 1, cellPos)
                End If
            Next
            cellPos += 1
        Loop
        rangeBottom = maxValue - minValue
        cellPos = cellStart
        shiftX = 0 - meanX
        shiftY = axisYMin - meanY
        cellPos = cellStart
        shiftBottom = shiftY - rangeBottom / 2
        Do While Module2.interpol1cs(0, cellPos) = CDbl(cornerCode)
            coordPos = 3
            For corner As Integer = 0 To 4
                Module2.interpol1cs(coordPos, cellPos) = Module2.interpol1cs(coordPos, cellPos) + shiftX
                Module2.interpol1cs(coordPos + 1, cellPos) = Module2.interpol1cs(coordPos + 1, cellPos) + shiftBottom
                coordPos += 2
            Next
            cellPos += 1
        Loop
        If CheckBox1.Checked And CheckBox1.Enabled And My.Forms.Chargement.ListBox3.Items.Count > 0 Then
            For linkRow As Integer = 0 To CInt(4 * Module2.li - 1)
                If Module2.IMGliaisACP(0, linkRow) = 3 Then
                    Do While Module2.IMGliaisACP(0, linkRow) = 3
                        linkCoord = 3
                        For linkPointIndex As Double = 0 To Module2.IMGliaisACP(2, linkRow) - 1
                            Module2.IMGliaisACP(linkCoord, linkRow) = Module2.IMGliaisACP(linkCoord, linkRow) + shiftX
                            Module2.IMGliaisACP(linkCoord + 1, linkRow) = Module2.IMGliaisACP(linkCoord + 1, linkRow) + shiftBottom
                            linkCoord += 2
                        Next
                        linkRow += 1
                    Loop
                End If
            Next
        End If
        If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
            Do While Module2.interpol1cs2(0, illustrPos) = CDbl(cornerCode)
                coordPos2 = 3
                For coordNumber As Long = 0 To Long.Parse(CStr(Module2.interpol1cs2(2, illustrPos)))
                    Module2.interpol1cs2(coordPos2, illustrPos) = Module2.interpol1cs2(coordPos2, illustrPos) + shiftX
                    Module2.interpol1cs2(coordPos2 + 1, illustrPos) = Module2.interpol1cs2(coordPos2 + 1, illustrPos) + shiftBottom
                    coordPos2 += 2
                Next
                illustrPos += 1
            Loop
        End If
        ' The work arrays are released now that the grids are placed.
        Module2.tab10cs = Nothing
        Module2.tab1ics = Nothing
        distances = Nothing
        Module2.dist2 = Nothing
        Module2.delta = Nothing
        Module2.indobcs = Nothing
        coefX = Nothing
        coefY = Nothing
        coords = Nothing

        ' Grid layer
        Module2.SERIZcs = New String(CInt(gridCount * 4)) {}
        For cell As Long = 0 To gridCellCount - 1
            Module2.SERIZcs(cell) = "5;0;"
            nbPoints = CLng(Module2.interpol1cs(2, cell))
            For coordRow As Long = 3 To 3 + nbPoints * 2 - 1
                Module2.SERIZcs(cell) = Module2.SERIZcs(cell) & Module2.interpol1cs(coordRow, cell) & "|"
            Next
        Next
        If ModuleACP.LN = "FR" Then
            Module2.outputpath = Module2.PathPROJET & "\Grilles\Grilles_ACP"
        Else
            Module2.outputpath = Module2.PathPROJET & "\Grids\PCA_Grid"
        End If
        gridShp = Module2.outputpath & "_ITP.shp"
        gridDbf = Module2.outputpath & "_ITP.dbf"
        gridShx = Module2.outputpath & "_ITP.shx"
        gridMwd = Module2.outputpath & "_ITP.mwd"
        gridMwx = Module2.outputpath & "_ITP.mwx"
        gridPrj = Module2.outputpath & "_ITP.prj"
        Module2.grilleACP.Close()
        If File.Exists(gridShp) Then
            File.Delete(gridShp)
        End If
        If File.Exists(gridDbf) Then
            File.Delete(gridDbf)
        End If
        If File.Exists(gridShx) Then
            File.Delete(gridShx)
        End If
        If File.Exists(gridMwd) Then
            File.Delete(gridMwd)
        End If
        If File.Exists(gridMwx) Then
            File.Delete(gridMwx)
        End If
        If File.Exists(gridPrj) Then
            File.Delete(gridPrj)
        End If
        ' The _ITP grid file holds the cell number in ID and the axis end, 0 to 3, in the model
        ' field.
        Module2.grilleACP.CreateNew(gridShp, ShpfileType.SHP_POLYGON)
        gridIdField = New Field()
        gridIdField.Type = FieldType.INTEGER_FIELD
        gridIdField.Name = "ID"
        Module2.grilleACP.EditInsertField(gridIdField, 0, Nothing)
        modelField = New Field()
        modelField.Type = FieldType.INTEGER_FIELD
        If ModuleACP.LN = "FR" Then
            modelField.Name = "ID_Modele"
        Else
            modelField.Name = "Model_ID"
        End If
        Module2.grilleACP.EditInsertField(modelField, 1, Nothing)
        gridIndex = 0
        gridShape.ShapeType = ShpfileType.SHP_POLYGON
        For cell As Long = 0 To gridCellCount - 1
            gridShape = New Shape()
            gridShape.CreateFromString(Module2.SERIZcs(cell))
            Module2.grilleACP.EditInsertShape(gridShape, gridIndex)
            Module2.grilleACP.EditCellValue(0, gridIndex, cell)
            Module2.grilleACP.EditCellValue(1, gridIndex, Module2.interpol1cs(0, cell))
            gridShape = Nothing
            gridIndex += 1
        Next
        Module2.grilleACP.StopEditingShapes(True, True, Nothing)
        ' The grid is closed and reopened from disk before display. It is drawn with line
        ' transparency 254 and a PaleTurquoise fill.
        Module2.grilleACP.Close()
        My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
        Module2.grilleACP.Open(gridShp, Nothing)
        gridLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.grilleACP, True, 2)
        My.Forms.Contrôle.Legend2.Map.LayerName(gridLayer) = Path.GetFileNameWithoutExtension(Module2.grilleACP.Filename)
        gridLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(gridLayer) & " (0/" & Module2.grilleACP.NumShapes.ToString() & ")"
        My.Forms.Contrôle.Legend2.Map.LayerName(gridLayer) = gridLayerName
        Module2.grilleACP.DefaultDrawingOptions.LineTransparency = 254
        Module2.grilleACP.DefaultDrawingOptions.FillColor = CUInt(ColorTranslator.ToWin32(Color.PaleTurquoise))

        ' Background illustrations layer
        If CheckBox2.Checked And CheckBox2.Enabled And My.Forms.Chargement.ListBox1.Items.Count > 0 Then
            Module2.SERIZcs2 = New String(CInt(illustrCount * 4)) {}
            illustrType = Module2.sfsc2.ShapefileType
            For cell As Long = 0 To illustrCellCount - 1
                ' The prefix follows the source layer's type: "1;" for points, "3;0;" for
                ' polylines and "5;0;" for polygons. Any other type gets no prefix.
                Select Case illustrType
                    Case ShpfileType.SHP_POINT
                        Module2.SERIZcs2(cell) = "1;"
                    Case ShpfileType.SHP_POLYLINE
                        Module2.SERIZcs2(cell) = "3;0;"
                    Case ShpfileType.SHP_POLYGON
                        Module2.SERIZcs2(cell) = "5;0;"
                End Select
                nbPoints = CLng(Module2.interpol1cs2(2, cell))
                For coordRow As Long = 3 To 3 + nbPoints * 2 - 1
                    Module2.SERIZcs2(cell) = Module2.SERIZcs2(cell) & Module2.interpol1cs2(coordRow, cell) & "|"
                Next
            Next
            If ModuleACP.LN = "FR" Then
                Module2.outputpath = Module2.PathPROJET & "\Illustrations ACP\Illustrations_ACP"
            Else
                Module2.outputpath = Module2.PathPROJET & "\PCA background\PCA_Background"
            End If
            illustrShp = Module2.outputpath & ".shp"
            illustrDbf = Module2.outputpath & ".dbf"
            illustrShx = Module2.outputpath & ".shx"
            illustrMwd = Module2.outputpath & ".mwd"
            illustrMwx = Module2.outputpath & ".mwx"
            illustrPrj = Module2.outputpath & ".prj"
            Module2.IllustrationsACP.Close()
            If File.Exists(illustrShp) Then
                File.Delete(illustrShp)
            End If
            If File.Exists(illustrDbf) Then
                File.Delete(illustrDbf)
            End If
            If File.Exists(illustrShx) Then
                File.Delete(illustrShx)
            End If
            If File.Exists(illustrMwd) Then
                File.Delete(illustrMwd)
            End If
            If File.Exists(illustrMwx) Then
                File.Delete(illustrMwx)
            End If
            If File.Exists(illustrPrj) Then
                File.Delete(illustrPrj)
            End If
            ' The background layer takes the type of sfsc2, with ID and a field for the axis end.
            Module2.IllustrationsACP.CreateNew(illustrShp, Module2.sfsc2.ShapefileType)
            illustrIdField = New Field()
            illustrIdField.Type = FieldType.INTEGER_FIELD
            illustrIdField.Name = "ID"
            Module2.IllustrationsACP.EditInsertField(illustrIdField, 0, Nothing)
            illustrField = New Field()
            illustrField.Type = FieldType.INTEGER_FIELD
            If ModuleACP.LN = "FR" Then
                illustrField.Name = "ID_Illustration"
            Else
                illustrField.Name = "Background_ID"
            End If
            Module2.IllustrationsACP.EditInsertField(illustrField, 1, Nothing)
            illustrIndex = 0
            gridShape.ShapeType = Module2.sfsc2.ShapefileType
            For cell As Long = 0 To illustrCellCount - 1
                gridShape = New Shape()
                gridShape.CreateFromString(Module2.SERIZcs2(cell))
                Module2.IllustrationsACP.EditInsertShape(gridShape, illustrIndex)
                Module2.IllustrationsACP.EditCellValue(0, illustrIndex, cell)
                Module2.IllustrationsACP.EditCellValue(1, illustrIndex, Module2.interpol1cs2(0, cell))
                illustrIndex += 1
            Next
            Module2.IllustrationsACP.StopEditingShapes(True, True, Nothing)
            Module2.IllustrationsACP.Close()
            My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
            ' FastMode is set before Open so that it applies to the layer as loaded.
            Module2.IllustrationsACP.FastMode = True
            Module2.IllustrationsACP.Open(illustrShp, Nothing)
            illustrLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.IllustrationsACP, True, 2)
            My.Forms.Contrôle.Legend2.Map.LayerName(illustrLayer) = Path.GetFileNameWithoutExtension(Module2.IllustrationsACP.Filename)
            illustrLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(illustrLayer) & " (0/" & Module2.IllustrationsACP.NumShapes.ToString() & ")"
            My.Forms.Contrôle.Legend2.Map.LayerName(illustrLayer) = illustrLayerName
        End If

        ' Links layer
        If CheckBox1.Checked And CheckBox1.Enabled And My.Forms.Chargement.ListBox3.Items.Count > 0 Then
            linkIndex = 0
            pointPos = 0
            linkShapeIndex = 0
            ' The link layer gets the fields ID and Model; Model holds pos, the axis end from 0 to
            ' 3.
            Module2.shapillustgraph.EditAddField("ID", FieldType.INTEGER_FIELD, 0, 5)
            If ModuleACP.LN = "FR" Then
                Module2.shapillustgraph.EditAddField("Modele", FieldType.INTEGER_FIELD, 0, 1)
            Else
                Module2.shapillustgraph.EditAddField("Model", FieldType.INTEGER_FIELD, 0, 1)
            End If
            ' Links are read back in the order written, as four end blocks of li columns, with li
            ' reloaded from row 1 of each block's first column.
            For pos = 0 To 3
                cornerIndex = CInt(Module2.IMGliaisACP(0, linkIndex))
                Module2.li = CLng(Module2.IMGliaisACP(1, linkIndex))
                For link As Long = 0 To Module2.li - 1
                    ' Each link becomes one polyline through its landmarks, drawn in their stored
                    ' order.
                    linkShape = New Shape()
                    linkShape.Create(ShpfileType.SHP_POLYLINE)
                    linkPoints = CInt(Module2.IMGliaisACP(2, linkIndex))
                    linkCoordPos2 = 3
                    For linkPointIndex As Integer = 1 To linkPoints
                        linkPoint = New MapWinGIS.Point()
                        linkPoint.x = Module2.IMGliaisACP(linkCoordPos2, linkIndex)
                        linkPoint.y = Module2.IMGliaisACP(linkCoordPos2 + 1, linkIndex)
                        linkCoordPos2 += 2
                        linkShape.InsertPoint(linkPoint, pointPos)
                        pointPos += 1
                    Next
                    Module2.shapillustgraph.EditInsertShape(linkShape, linkShapeIndex)
                    Module2.shapillustgraph.EditCellValue(0, linkShapeIndex, linkShapeIndex)
                    Module2.shapillustgraph.EditCellValue(1, linkShapeIndex, pos)
                    linkShapeIndex += 1
                    linkIndex += 1
                Next
            Next
            If ModuleACP.LN = "FR" Then
                linksShp = Module2.PathPROJET & "\Liaisons ACP\Liaisons_ACP.shp"
                linksDbf = Module2.PathPROJET & "\Liaisons ACP\Liaisons_ACP.dbf"
                linksShx = Module2.PathPROJET & "\Liaisons ACP\Liaisons_ACP.shx"
            Else
                linksShp = Module2.PathPROJET & "\PCA links\PCA_links.shp"
                linksDbf = Module2.PathPROJET & "\PCA links\PCA_links.dbf"
                linksShx = Module2.PathPROJET & "\PCA links\PCA_links.shx"
            End If
            ' Old link files are deleted before SaveAs. The layer is then closed and reopened from
            ' disk so it displays the saved file.
            If File.Exists(linksShp) Then
                File.Delete(linksShp)
            End If
            If File.Exists(linksDbf) Then
                File.Delete(linksDbf)
            End If
            If File.Exists(linksShx) Then
                File.Delete(linksShx)
            End If
            Module2.shapillustgraph.SaveAs(linksShp, Nothing)
            Module2.shapillustgraph.Close()
            My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
            Module2.shapillustgraph.Open(linksShp, Nothing)
            linksLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.shapillustgraph, True, 2)
            My.Forms.Contrôle.Legend2.Map.LayerName(linksLayer) = Path.GetFileNameWithoutExtension(Module2.shapillustgraph.Filename)
            linksLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(linksLayer) & " (0/" & Module2.shapillustgraph.NumShapes.ToString() & ")"
            My.Forms.Contrôle.Legend2.Map.LayerName(linksLayer) = linksLayerName
            Module2.shapillustgraph.DefaultDrawingOptions.LineTransparency = 254
        End If
        ' The map is redrawn and zoomed so all new layers are in view.
        My.Forms.Principal.AxMap2.Redraw()
        My.Forms.Principal.AxMap2.ZoomToMaxVisibleExtents()

        ' Scree chart
        Chart1.Series.RemoveAt(0)
        screeSeries = New Series()
        screeSeries.ChartType = SeriesChartType.Line
        Chart1.ChartAreas(0).AxisX.Interval = 1
        Chart1.ChartAreas(0).AxisX.Minimum = 1
        ComboBox5.Items.Clear()
        For factorNumber As Integer = 10 To ModuleACP.dimcovar - 1
            ComboBox5.Items.Add(factorNumber)
        Next
        For factorRow As Integer = 0 To 9
            screeSeries.Points.Add(ModuleACP.cumulvalprop(factorRow))
        Next
        screeSeries.ChartArea = "ChartArea1"
        Chart1.Series.Add(screeSeries)
        Chart1.Legends.RemoveAt(0)
        Chart1.Update()

        ' Selection of the image points layer
        For layerPos As Integer = 0 To My.Forms.Contrôle.Legend2.Layers.Count - 1
            layerHandle = My.Forms.Principal.AxMap2.get_LayerHandle(layerPos)
            layerFile = CType(My.Forms.Principal.AxMap2.get_GetObject(layerHandle), Shapefile)
            If ModuleACP.LN = "FR" Then
                layerSuffix = "\Images_EM"
            Else
                layerSuffix = "\Images_MS"
            End If
            If InStr(layerFile.Filename, layerSuffix) <> 0 Then
                imagesLayerHandle = layerHandle
            End If
        Next
        My.Forms.Contrôle.Legend2.SelectedLayer = imagesLayerHandle
        Module1.layactif()
        Module1.tableouverte = True
        Module1.nouvellesel = False
        My.Forms.Principal.AxMap2.ClearDrawing(Module1.loc3_hndl)
        Module1.clicdown = True
        Module1.clicd = True
        My.Forms.Contrôle.TabControl1.SelectedIndex = 1
        Module1.selcol()
        Module1.selectok = True
        Module1.layselect()
        Module1.tab()
        Module1.cletabsel = Module1.tabselect.ToString() & Module1.sellay.ToString()
        Module1.cletabsel2 = Module1.cletabsel
        Module1.nouvellesel = True
        ' selshapefile3 is assigned in this procedure only in interface mode 3.
        Module1.selshapefile3.ShapeSelected(0) = True
        Module1.selshapefile = CType(My.Forms.Principal.AxMap2.get_GetObject(imagesLayerHandle), Shapefile)
        Module1.selshapefile.ShapeSelected(0) = True
        ' The first image point is selected by a box reaching 0.001 on each side of its centre, so
        ' only points that close are hit.
        selectionBox = New Extents()
        centerX = Module2.sfACP_P.Shape(0).Center.x
        centerY = Module2.sfACP_P.Shape(0).Center.y
        boxXMin = centerX - 0.001
        boxYMin = centerY - 0.001
        boxXMax = centerX + 0.001
        boxYMax = centerY + 0.001
        selectionBox.SetBounds(boxXMin, boxYMin, 0, boxXMax, boxYMax, 0)
        Module1.selshapefile.SelectShapes(selectionBox, 0, SelectMode.INTERSECTION, Module1.shapes)
        Module1.idcible = 0
        Module1.selectok = False
        My.Forms.Principal.ToolStripButton23.BackColor = Color.White
        My.Forms.Principal.AxMap1.CursorMode = tkCursorMode.cmNone
        My.Forms.Principal.AxMap2.CursorMode = tkCursorMode.cmNone
        My.Forms.Principal.AxMap3.CursorMode = tkCursorMode.cmNone
        Module1.tout_sel()
        Module1.annulselect()
        If Module1.ident Then
            Module1.maj_ident()
        End If
        My.Forms.Principal.ToolStripButton55.Enabled = True
        My.Forms.Contrôle.Visible = True
        My.Forms.Contrôle.TabControl1.Enabled = True
        Module1.loc6_hndl = My.Forms.Principal.AxMap1.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)

        ' Cluster hulls layer
        multiPoints = New Shapefile()
        multiPoints.CreateNew("", ShpfileType.SHP_MULTIPOINT)
        ' The hull layer goes to ACP\Clusters or PCA\Clusters, after the same close-and-delete
        ' steps as the other layers.
        If ModuleACP.LN = "FR" Then
            Module2.outputpath = Module2.PathPROJET & "\ACP\Clusters"
            shpPath = Module2.outputpath & ".shp"
            dbfPath = Module2.outputpath & ".dbf"
            shxPath = Module2.outputpath & ".shx"
            mwdPath = Module2.outputpath & ".mwd"
            mwxPath = Module2.outputpath & ".mwx"
            prjPath = Module2.outputpath & ".prj"
            Module2.SHPFILEHULL.Close()
            If File.Exists(shpPath) Then
                File.Delete(shpPath)
            End If
            If File.Exists(dbfPath) Then
                File.Delete(dbfPath)
            End If
            If File.Exists(shxPath) Then
                File.Delete(shxPath)
            End If
            If File.Exists(mwdPath) Then
                File.Delete(mwdPath)
            End If
            If File.Exists(mwxPath) Then
                File.Delete(mwxPath)
            End If
            If File.Exists(prjPath) Then
                File.Delete(prjPath)
            End If
        Else
            Module2.outputpath = Module2.PathPROJET & "\PCA\Clusters"
            shpPath = Module2.outputpath & ".shp"
            dbfPath = Module2.outputpath & ".dbf"
            shxPath = Module2.outputpath & ".shx"
            mwdPath = Module2.outputpath & ".mwd"
            mwxPath = Module2.outputpath & ".mwx"
            prjPath = Module2.outputpath & ".prj"
            Module2.SHPFILEHULL.Close()
            If File.Exists(shpPath) Then
                File.Delete(shpPath)
            End If
            If File.Exists(dbfPath) Then
                File.Delete(dbfPath)
            End If
            If File.Exists(shxPath) Then
                File.Delete(shxPath)
            End If
            If File.Exists(mwdPath) Then
                File.Delete(mwdPath)
            End If
            If File.Exists(mwxPath) Then
                File.Delete(mwxPath)
            End If
            If File.Exists(prjPath) Then
                File.Delete(prjPath)
            End If
        End If
        Module2.SHPFILEHULL.CreateNew(shpPath, ShpfileType.SHP_POLYGON)
        Module2.SHPFILEHULL.StartEditingShapes(True, Nothing)
        Module2.SHPFILEHULL.StartEditingTable(Nothing)
        hullIdField = New Field()
        hullIdField.Name = "ID"
        hullIdField.Type = FieldType.INTEGER_FIELD
        clusterField = New Field()
        clusterField.Name = "Cluster"
        clusterField.Type = FieldType.INTEGER_FIELD
        Module2.SHPFILEHULL.EditInsertField(hullIdField, 0, Nothing)
        Module2.SHPFILEHULL.EditInsertField(clusterField, 1, Nothing)
        ' Hulls are built for clusters 0 to k2 - 1. A point joins a hull when the last field,
        ' where the Cluster label was put, equals the cluster number as text. Its coordinates come
        ' from the text after the last ";" of its serialized form.
        For cluster As Integer = 0 To ModuleACP.k2 - 1
            hullString = "8;"
            multiPoint = New Shape()
            multiPoint.ShapeType = ShpfileType.SHP_MULTIPOINT
            clusterSize = 0
            lastShape = Module2.sfACP_P.NumShapes - 1
            Module2.xc = 0
            Do While Module2.xc <= lastShape
                If Module2.sfACP_P.CellValue(Module2.sfACP_P.NumFields - 1, Module2.xc) = cluster.ToString() Then
                    clusterPoint = Module2.sfACP_P.Shape(Module2.xc)
                    lastSep = InStrRev(clusterPoint.SerializeToString(), ";")
                    serialized = clusterPoint.SerializeToString()
                    textLength = Len(serialized) - lastSep
                    coordText = Mid(serialized, lastSep + 1, textLength)
                    pointCoords = coordText.Split("|"c)
                    hullString = hullString & pointCoords(0) & "|" & pointCoords(1) & "|"
                    clusterSize += 1
                End If
                Module2.xc += 1
            Loop
            multiPoint.CreateFromString(hullString)
            hullShape = New Shape()
            hullShape.ShapeType = ShpfileType.SHP_POLYGON
            ' Two points have no area, so a polygon running there and back is built by hand.
            ' "8;1|2|3|4|" loses its two-character "8;" through Mid from position 3, giving
            ' "5;0;1|2|3|4|1|2|".
            If clusterSize = 2 Then
                textLength = Len(hullString) - 2
                coordText = Mid(hullString, 3, textLength)
                pairCoords = coordText.Split("|"c)
                hullString = "5;0;" & pairCoords(0) & "|" & pairCoords(1) & "|" & pairCoords(2) & "|" & pairCoords(3) & "|" & pairCoords(0) & "|" & pairCoords(1) & "|"
                hullShape.CreateFromString(hullString)
            Else
                ' Any other point count uses the convex hull of the multipoint.
                hullShape = multiPoint.ConvexHull()
            End If
            ' The hull is stored at the cluster's index, with the cluster number in both ID and
            ' Cluster.
            Module2.SHPFILEHULL.EditInsertShape(hullShape, cluster)
            Module2.SHPFILEHULL.EditCellValue(0, cluster, cluster)
            Module2.SHPFILEHULL.EditCellValue(1, cluster, cluster)
        Next
        Module2.SHPFILEHULL.StopEditingShapes(True, True, Nothing)
        Module2.SHPFILEHULL.StopEditingTable(True, Nothing)
        Module2.SHPFILEHULL.Save(Nothing)
        If Module2.SHPFILEHULL.NumShapes > 0 Then
            Module2.pMyShapeFileCluster.Close()
            My.Forms.Contrôle.Legend2.Map = CType(My.Forms.Principal.AxMap2.GetOcx(), MapWinGIS.Map)
            Module2.pMyShapeFileCluster.Open(shpPath, Nothing)
            clusterLayer = My.Forms.Contrôle.Legend2.Layers.Add(Module2.pMyShapeFileCluster, True, 2)
            My.Forms.Contrôle.Legend2.Map.LayerName(clusterLayer) = Path.GetFileNameWithoutExtension(Module2.pMyShapeFileCluster.Filename)
            clusterLayerName = My.Forms.Contrôle.Legend2.Map.LayerName(clusterLayer) & " (0/" & Module2.pMyShapeFileCluster.NumShapes.ToString() & ")"
            My.Forms.Contrôle.Legend2.Map.LayerName(clusterLayer) = clusterLayerName
            DirectCast(My.Forms.Contrôle.Legend2, Control).Refresh()
        End If

        ' Layer order
        For layerPos As Integer = 0 To My.Forms.Contrôle.Legend2.Layers.Count - 1
            Dim handle As Integer = My.Forms.Principal.AxMap2.get_LayerHandle(layerPos)
            Dim layerName As String = My.Forms.Principal.AxMap2.get_LayerName(handle)
            Dim countPos As Integer = layerName.LastIndexOf(" (")
            layerName = Strings.Left(layerName, countPos)
            If layerName = "Clusters" Then
                My.Forms.Contrôle.Legend2.Layers.MoveLayer(handle, 0, 0)
            End If
        Next
        For layerPos As Integer = 0 To My.Forms.Contrôle.Legend2.Layers.Count - 1
            Dim handle As Integer = My.Forms.Principal.AxMap2.get_LayerHandle(layerPos)
            Dim layerName As String = My.Forms.Principal.AxMap2.get_LayerName(handle)
            Dim countPos As Integer = layerName.LastIndexOf(" (")
            layerName = Strings.Left(layerName, countPos)
            If layerName = "Axes" Then
                My.Forms.Contrôle.Legend2.Layers.MoveLayer(handle, 0, 0)
            End If
        Next
        For layerPos As Integer = 0 To My.Forms.Contrôle.Legend2.Layers.Count - 1
            Dim handle As Integer = My.Forms.Principal.AxMap2.get_LayerHandle(layerPos)
            Dim layerName As String = My.Forms.Principal.AxMap2.get_LayerName(handle)
            Dim countPos As Integer = layerName.LastIndexOf(" (")
            layerName = Strings.Left(layerName, countPos)
            If ModuleACP.LN = "FR" Then
                If layerName = "Bordure" Then
                    My.Forms.Contrôle.Legend2.Layers.MoveLayer(handle, 0, 0)
                End If
            ElseIf layerName = "Border" Then
                My.Forms.Contrôle.Legend2.Layers.MoveLayer(handle, 0, 0)
            End If
        Next

        ' Cluster colours
        If CheckBox3.Checked Then
            ' Cluster colouring sets the point size to 12 and builds one category per unique value
            ' of the last field (Cluster) on activshapefile. Random breaks every 0.1 from 0 to 1
            ' get colours whose parts each run from 0 to 254.
            Module2.sfACP_P.DefaultDrawingOptions.PointSize = 12
            Module1.activshapefile.Categories.Generate(Module2.sfACP_P.NumFields - 1, tkClassificationType.ctUniqueValues, 0)
            Module1.activshapefile.Categories.ApplyExpressions()
            Module1.scheme.Clear()
            Dim rnd As New Random()
            Dim colorValue As Integer, redValue As Integer, greenValue As Integer, blueValue As Integer
            For breakValue As Double = 0 To 1 Step 0.1
                redValue = rnd.Next(0, 255)
                greenValue = rnd.Next(0, 255)
                blueValue = rnd.Next(0, 255)
                colorValue = Convert.ToUInt32(RGB(redValue, greenValue, blueValue))
                Module1.scheme.AddBreak(breakValue, colorValue)
            Next
            Module2.sfACP_P.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeRandom, Module1.scheme)
            ' The first categories then get fixed fill colours in a set order. With more than
            ' eight clusters, the first eight are fixed and the rest keep the random colours.
            Select Case ModuleACP.k2
                Case 2
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                Case 3
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module1.activshapefile.Categories.Item(2).DrawingOptions.FillColor = 10485760
                Case 4
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module1.activshapefile.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module1.activshapefile.Categories.Item(3).DrawingOptions.FillColor = 16776960
                Case 5
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module1.activshapefile.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module1.activshapefile.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module1.activshapefile.Categories.Item(4).DrawingOptions.FillColor = 255
                Case 6
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module1.activshapefile.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module1.activshapefile.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module1.activshapefile.Categories.Item(4).DrawingOptions.FillColor = 255
                    Module1.activshapefile.Categories.Item(5).DrawingOptions.FillColor = 33023
                Case 7
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module1.activshapefile.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module1.activshapefile.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module1.activshapefile.Categories.Item(4).DrawingOptions.FillColor = 255
                    Module1.activshapefile.Categories.Item(5).DrawingOptions.FillColor = 33023
                    Module1.activshapefile.Categories.Item(6).DrawingOptions.FillColor = 65535
                Case Is >= 8
                    Module1.activshapefile.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module1.activshapefile.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module1.activshapefile.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module1.activshapefile.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module1.activshapefile.Categories.Item(4).DrawingOptions.FillColor = 255
                    Module1.activshapefile.Categories.Item(5).DrawingOptions.FillColor = 33023
                    Module1.activshapefile.Categories.Item(6).DrawingOptions.FillColor = 65535
                    Module1.activshapefile.Categories.Item(7).DrawingOptions.FillColor = 45824
            End Select
            Module1.memorandom = True
        Else
            ' Without k-means, the categories are cleared and k2 is set to 1.
            Module1.activshapefile.Categories.Clear()
            ModuleACP.k2 = 1
        End If
        ' The hull fill is half transparent and its outline hidden.
        Module2.pMyShapeFileCluster.DefaultDrawingOptions.FillTransparency = 50
        Module2.pMyShapeFileCluster.DefaultDrawingOptions.LineTransparency = 254
        If CheckBox3.Checked Then
            ' The hull categories follow the Cluster field with k2 classes and use the same fixed
            ' list in the same order, so a cluster's hull and its points share a colour. Here only
            ' k2 from 2 to 8 gets fixed colours; nine or more keep the random scheme.
            Module2.pMyShapeFileCluster.Categories.Generate(Module2.pMyShapeFileCluster.NumFields - 1, tkClassificationType.ctUniqueValues, ModuleACP.k2)
            Module2.pMyShapeFileCluster.Categories.ApplyExpressions()
            Module1.scheme.Clear()
            Dim rnd2 As New Random()
            Dim colorValue2 As Integer, redValue2 As Integer, greenValue2 As Integer, blueValue2 As Integer
            For breakValue2 As Double = 0 To 1 Step 0.1
                redValue2 = rnd2.Next(0, 255)
                greenValue2 = rnd2.Next(0, 255)
                blueValue2 = rnd2.Next(0, 255)
                colorValue2 = Convert.ToUInt32(RGB(redValue2, greenValue2, blueValue2))
                Module1.scheme.AddBreak(breakValue2, colorValue2)
            Next
            Module2.pMyShapeFileCluster.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeRandom, Module1.scheme)
            Select Case ModuleACP.k2
                Case 2
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                Case 3
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module2.pMyShapeFileCluster.Categories.Item(2).DrawingOptions.FillColor = 10485760
                Case 4
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module2.pMyShapeFileCluster.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module2.pMyShapeFileCluster.Categories.Item(3).DrawingOptions.FillColor = 16776960
                Case 5
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module2.pMyShapeFileCluster.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module2.pMyShapeFileCluster.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module2.pMyShapeFileCluster.Categories.Item(4).DrawingOptions.FillColor = 255
                Case 6
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module2.pMyShapeFileCluster.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module2.pMyShapeFileCluster.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module2.pMyShapeFileCluster.Categories.Item(4).DrawingOptions.FillColor = 255
                    Module2.pMyShapeFileCluster.Categories.Item(5).DrawingOptions.FillColor = 33023
                Case 7
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module2.pMyShapeFileCluster.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module2.pMyShapeFileCluster.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module2.pMyShapeFileCluster.Categories.Item(4).DrawingOptions.FillColor = 255
                    Module2.pMyShapeFileCluster.Categories.Item(5).DrawingOptions.FillColor = 33023
                    Module2.pMyShapeFileCluster.Categories.Item(6).DrawingOptions.FillColor = 65535
                Case 8
                    Module2.pMyShapeFileCluster.Categories.Item(0).DrawingOptions.FillColor = 65280
                    Module2.pMyShapeFileCluster.Categories.Item(1).DrawingOptions.FillColor = 16711935
                    Module2.pMyShapeFileCluster.Categories.Item(2).DrawingOptions.FillColor = 10485760
                    Module2.pMyShapeFileCluster.Categories.Item(3).DrawingOptions.FillColor = 16776960
                    Module2.pMyShapeFileCluster.Categories.Item(4).DrawingOptions.FillColor = 255
                    Module2.pMyShapeFileCluster.Categories.Item(5).DrawingOptions.FillColor = 33023
                    Module2.pMyShapeFileCluster.Categories.Item(6).DrawingOptions.FillColor = 65535
                    Module2.pMyShapeFileCluster.Categories.Item(7).DrawingOptions.FillColor = 45824
            End Select
        End If
        My.Forms.Principal.AxMap2.Redraw()
        DirectCast(My.Forms.Contrôle.Legend2, Control).Refresh()
        If Module1.Interfacex = 2 Then
            My.Forms.Principal.ToolStripButton23.Enabled = True
            My.Forms.Contrôle.TabControl1.SelectedIndex = 1
        Else
            My.Forms.Principal.ToolStripButton23.Enabled = True
            My.Forms.Contrôle.TabControl1.SelectedIndex = 0
        End If
        ' AxMap1 zooms to each layer whose name contains Grille_G_ITP or Grid_G_ITP but not
        ' _Image_, so the last match decides the final view.
        For layerPos As Integer = 0 To My.Forms.Contrôle.Legend1.Layers.Count - 1
            Dim handle As Integer = My.Forms.Principal.AxMap1.get_LayerHandle(layerPos)
            Dim layerName As String = My.Forms.Contrôle.Legend1.Map.LayerName(handle)
            If ModuleACP.LN = "FR" Then
                If layerName.Contains("Grille_G_ITP") And Not layerName.Contains("_Image_") Then
                    My.Forms.Principal.AxMap1.ZoomToLayer(handle)
                End If
            ElseIf layerName.Contains("Grid_G_ITP") And Not layerName.Contains("_Image_") Then
                My.Forms.Principal.AxMap1.ZoomToLayer(handle)
            End If
        Next
        DirectCast(My.Forms.Contrôle.Legend2, Control).Refresh()
        DirectCast(My.Forms.Contrôle.Legend2, Control).Update()
        If Module1.Interfacex = 2 Or Module1.Interfacex = 3 Then
            My.Forms.Principal.FichierToolStripMenuItem.Enabled = True
            My.Forms.Principal.DataGridView3.Enabled = True
            Module1.quittb = True
        End If
        My.Forms.Contrôle.Legend2.SelectedLayer = imagesLayerHandle
        Module1.layactif()
        Module1.axmap1coul()
        ' The cursor and Button1 are restored, ending the state set at the start of the run.
        Me.Cursor = Cursors.Default
        Button1.Enabled = True
        ' enreg is called only when no file exists yet at the path in cheminprojet.
        If Not My.Computer.FileSystem.FileExists(Module1.cheminprojet) Then
            ModuleACP.enreg()
        End If
    End Sub

End Class
