' Sets up the PCA options form. It localises captions to French or English from LN, makes the
' scree chart zoomable, fills the factor lists with F1–F100, and fills the link and background
' lists from the Chargement form's list boxes. Choosing a link layer reads its semicolon-separated
' text file twice: the first pass finds the widest line and sizes modelgraph, illustrgraph and
' IMGliaisACP, and the second copies each line's fields into modelgraph. Choosing a background
' layer opens its shapefile, splits multipart shapes and derives dimtab1cs2 from the largest point
' count. The other handlers redraw the cumulative variance curve, enable the k-means controls and
' cap the cluster count.
Imports MapWinGIS
Imports MapWinGeoProc
Imports MapWinInterfaces
Imports System.IO
Imports Accord.Math.Optimization
Imports System.Math
Imports Accord
Imports System.Linq
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class ACP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can attach these controls' event
    ''' procedures.
    ''' </summary>
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox

    '-----------------------------------------
    ' Chargement Interface
    '-----------------------------------------
    Private Sub ACP_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Any LN value other than "FR" gives the English captions.
        If LN = "FR" Then
            Me.Text = "ACP"
            Label1.Text = "Axe horizontal"
            Label2.Text = "Axe vertical"
            CheckBox7.Text = "Inverser"
            CheckBox4.Text = "Afficher les résidus"
            CheckBox5.Text = "Afficher la matrice de covariance"
            CheckBox6.Text = "Afficher les vecteurs propres"
            CheckBox3.Text = "Calcul des clusters K-means"
            Label3.Text = "Nombre de clusters"
            Label5.Text = "Initialisation"
            CheckBox1.Text = "Afficher un schéma de liaison"
            CheckBox2.Text = "Afficher une illustration"
            Label4.Text = "Facteurs visibles"
            Button1.Text = "Appliquer"
            Button2.Text = "Fermer"

        Else
            Me.Text = "PCA"
            Label1.Text = "Horizontal axis"
            Label2.Text = "Vertical axis"
            CheckBox7.Text = "Reverse"
            CheckBox4.Text = "Show residuals"
            CheckBox5.Text = "Show covariance matrix"
            CheckBox6.Text = "Show eigenvectors"
            CheckBox3.Text = "Calculation of K-means clusters"
            Label3.Text = "Number of clusters"
            Label5.Text = "Initialization"
            CheckBox1.Text = "View a linking diagram"
            CheckBox2.Text = "Show a background"
            Label4.Text = "Visible factors"
            Button1.Text = "Apply"
            Button2.Text = "Close"


        End If

        ' Setting Owner keeps this form above Principal, and CenterToParent places it over
        ' Principal.
        Principal.AxMap2.Enabled = True
        Principal.AxMap3.Enabled = False
        Me.Owner = Principal
        Me.CenterToParent()
        ' Checked before CheckBox1 is disabled below, so with no link layers it stays checked but
        ' greyed out; checking it also raises CheckBox1_CheckedChanged, which sets afflias.
        CheckBox1.Checked = True

        Chart1.Legends.Clear()
        ' User selection on the X cursor together with zoomable axes lets the user drag a range on
        ' the chart to zoom.
        Chart1.ChartAreas(0).CursorX.IsUserSelectionEnabled = True


        Chart1.ChartAreas(0).AxisX.ScaleView.Zoomable = True
        Chart1.ChartAreas(0).AxisY.ScaleView.Zoomable = True

        Chart1.ChartAreas(0).CursorX.AutoScroll = True
        Chart1.ChartAreas(0).CursorY.AutoScroll = True


        If LN = "FR" Then
            Chart1.ChartAreas(0).AxisX.Title = "Facteurs"
            Chart1.ChartAreas(0).AxisY.Title = "% de variance expliquée"
        Else
            Chart1.ChartAreas(0).AxisX.Title = "Factors"
            Chart1.ChartAreas(0).AxisY.Title = "% variance explained"
        End If


        ' Item i is "F" followed by i+1, so index 0 holds "F1" and index 99 holds "F100".
        For i = 0 To 99
            ComboBox1.Items.Add("F" & CStr(i + 1))
            ComboBox2.Items.Add("F" & CStr(i + 1))
        Next


        ' SelectedItem matches by string, so this defaults the axes to the first two factors.
        ComboBox1.SelectedItem = "F1"
        ComboBox2.SelectedItem = "F2"

        ' grilles
        If LN = "FR" Then
            ' The grid shapefile sfscg lives in a folder whose name, like the file name, depends
            ' on the language.
            sfscg.Open(PathPROJET & "\Grilles\Grille_G.shp")
        Else
            sfscg.Open(PathPROJET & "\Grids\Grid_G.shp")
        End If


        anim = False


        If LN = "FR" Then
            ComboBox6.Items.Add("Uniforme")
            ComboBox6.Items.Add("Kmeans++")
            ComboBox6.Items.Add("PAM")
        Else
            ComboBox6.Items.Add("Uniform")
            ComboBox6.Items.Add("Kmeans++")
            ComboBox6.Items.Add("PAM")
        End If

        ' Index 1 is "Kmeans++" in both languages because the three entries are added in the same
        ' order.
        ComboBox6.SelectedIndex = 1

        ' shapefile des liaisons
        '------------------------------
        CheckBox1.Enabled = False


        ' The link and background controls start disabled and are re-enabled only when the
        ' matching Chargement list has entries.
        CheckBox2.Enabled = False

        ComboBox3.Enabled = False


        ComboBox4.Enabled = False

        ' Display names come from tablist3 by dropping everything up to the last backslash and the
        ' last four characters, e.g. "C:\p\roads.shp" gives pos2 = 5, then "roads.shp", then
        ' "roads"; tablist3 must hold at least as many paths as ListBox3 has items.
        If Chargement.ListBox3.Items.Count > 0 Then
            CheckBox1.Enabled = True

            ComboBox3.Enabled = True
            Dim pos2 As Integer
            Dim ch As String

            ComboBox3.Items.Clear()
            For i = 0 To Chargement.ListBox3.Items.Count - 1
                pos2 = tablist3(i).LastIndexOf("\") + 1
                ch = Microsoft.VisualBasic.Right(tablist3(i), Len(tablist3(i)) - pos2)
                ch = Microsoft.VisualBasic.Left(ch, Len(ch) - 4)
                ComboBox3.Items.Add(ch)
            Next
            ' Setting SelectedIndex raises ComboBox3_SelectedIndexChanged, which reads the link
            ' file; any error there is trapped, shown to the user and leaves CheckBox1 unchecked.
            ' Resume Next stays in force for the rest of this procedure.
            On Error Resume Next
            ComboBox3.SelectedIndex = 0
            If Err.Number <> 0 Then MsgBox(Err.Description)
            CheckBox1.Checked = (Err.Number = 0)

        End If

        ' shapefile (i.e unité de regroupement) des illustrations
        '---------------------------------------------------------

        If Chargement.ListBox1.Items.Count > 0 Then



            CheckBox2.Enabled = True

            ComboBox4.Enabled = True
            Dim pos As Integer
            Dim ch As String

            ComboBox4.Items.Clear()
            ' Same name stripping as above, applied to the background paths in tablist1.
            For i = 0 To Chargement.ListBox1.Items.Count - 1
                pos = tablist1(i).LastIndexOf("\") + 1
                ch = Microsoft.VisualBasic.Right(tablist1(i), Len(tablist1(i)) - pos)
                ch = Microsoft.VisualBasic.Left(ch, Len(ch) - 4)
                ComboBox4.Items.Add(ch)
            Next
            On Error Resume Next

            ' Raises ComboBox4_SelectedIndexChanged to open the first background shapefile;
            ' because Resume Next is active, errors from that handler are skipped without a
            ' message.
            ComboBox4.SelectedIndex = 0
            CheckBox2.Checked = True
        End If
        ' Checking CheckBox3 runs its handler, which enables the cluster count and initialisation
        ' controls.
        CheckBox3.Checked = True
        CheckBox6.Checked = False


        NumericUpDown1.Enabled = True


    End Sub


    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged

        ' acpliais selects the file, e.g. index 2 reads "\liaison2.txt" in French or "\link2.txt"
        ' in English.
        acpliais = ComboBox3.SelectedIndex
        Dim txt1 As String
        ' Lecture du shape de liaison
        txt1 = sfsc.ShapefileType

        Dim nbpoly As Long
        nbpoly = sfsc.NumShapes


        ' lecture du fichier texte
        Dim strArray() As String
        If LN = "FR" Then
            strArray = File.ReadAllLines(PathPROJET & "\liaison" & acpliais.ToString & ".txt")
        Else
            strArray = File.ReadAllLines(PathPROJET & "\link" & acpliais.ToString & ".txt")
        End If

        Dim tcls As Integer
        ' The line count tcls sets the first dimension of the arrays sized below.
        tcls = strArray.Length
        Dim har As System.IO.StreamReader
        Dim chain As String = ""
        If LN = "FR" Then
            har = New IO.StreamReader(PathPROJET & "\liaison" & acpliais.ToString & ".txt")
        Else
            har = New IO.StreamReader(PathPROJET & "\link" & acpliais.ToString & ".txt")
        End If


        Dim val() As String
        Dim dimma As Long = 0
        Dim dimmb As Long = 0
        ' First pass: dimma ends as the largest number of ';' fields on any line. In VB, comparing
        ' a String with Nothing treats Nothing as "", so blank lines are skipped as well as the
        ' end of the file.
        While chain IsNot Nothing
            '---------------------------------
            chain = har.ReadLine
            If chain <> Nothing Then

                For i = 0 To tcls - 1

                    '----------------------------
                    val = chain.Split(";")
                    dimmb = val.Length
                    If dimmb >= dimma Then
                        dimma = dimmb
                    End If

                Next

            End If
        End While
        har.Close()
        chain = ""


        ' ReDim bounds are inclusive. For example, 10 lines with at most 5 fields give
        ' modelgraph(10,3), that is 11 by 4, tailletotale = 200 and IMGliaisACP(13,200).
        ReDim modelgraph(tcls, dimma - 2)
        ReDim illustrgraph(tcls, dimma - 2)
        Dim tailletotale As Integer
        tailletotale = 4 * tcls * dimma
        ReDim IMGliaisACP(3 + dimma * 2, tailletotale)

        li = 0
        Dim j As Long = 0

        If LN = "FR" Then
            har = New IO.StreamReader(PathPROJET & "\liaison" & acpliais.ToString & ".txt")
        Else
            har = New IO.StreamReader(PathPROJET & "\link" & acpliais.ToString & ".txt")
        End If

        Try
        ' Second pass: the first field of each line bounds the copy, so fields 0 to val(0) go to
        ' columns 0 to val(0) of row li. val(0) must therefore not exceed dimma-2, e.g. "2;a;b;c"
        ' fills columns 0 to 2.
        While chain IsNot Nothing
            Dim tailll As Long

            chain = har.ReadLine
            If chain <> Nothing Then
                val = chain.Split(";")

                tailll = 0
                For j = 0 To val(0)
                    modelgraph(li, j) = val(tailll)
                    tailll = tailll + 1
                Next

                li = li + 1
            End If

        End While
        Finally
        ' Finally closes the reader even when a line fails to convert or overruns the array.
        har.Close()
        End Try

    End Sub


    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged
        ' Closes the previously chosen background before another is opened into the same object.
        sfsc2.Close()


        Dim prec As String
        Dim pos As Integer


        ' Here pos is not incremented, so the name keeps its leading backslash, e.g.
        ' "C:\p\zones.shp" gives "\zones" and then "\zones_IL.shp"; this is why the folder
        ' concatenation has no separator.
        pos = Chargement.ListBox1.Items(ComboBox4.SelectedIndex).ToString.LastIndexOf("\")
        prec = Microsoft.VisualBasic.Right(Chargement.ListBox1.Items(ComboBox4.SelectedIndex), Len(Chargement.ListBox1.Items(ComboBox4.SelectedIndex)) - pos)
        prec = Microsoft.VisualBasic.Left(prec, Len(prec) - 4)

        If LN = "FR" Then
            prec = prec & "_IL.shp"
            sfsc2.Open(PathPROJET & "\Illustrations" & prec)
        Else
            prec = prec & "_BG.shp"
            sfsc2.Open(PathPROJET & "\Background" & prec)
        End If


        ' ExplodeShapes(False) builds a new shapefile with multipart shapes split into single
        ' parts; the source is closed, and from here sfsc2 and sfexplo both refer to the result.
        sfexplo = CType(sfsc2.ExplodeShapes(False), Shapefile)
        sfsc2.Close()
        sfsc2 = sfexplo
        ' An empty shapefile stops here, so dimtab1cs2 keeps the value it had before.
        If sfsc2.NumShapes = 0 Then
            If LN = "FR" Then
                MsgBox("Le shapefile ne contient aucune entité")
                Exit Sub
            Else
                MsgBox("The shapefile does not contain any entities")
                Exit Sub
            End If

        End If
        ' QuickPoints returns each shape's points through nbpoin, and the loop keeps the largest
        ' count.
        Dim nbpoin As Integer
        dimtab1cs2 = 0
        If sfsc2.NumShapes > 0 Then
            For i = 0 To sfsc2.NumShapes - 1
                sfsc2.QuickPoints(i, nbpoin)
                If nbpoin > dimtab1cs2 Then
                    dimtab1cs2 = nbpoin
                End If
            Next i
        End If




        ' The result is twice the largest point count plus five, e.g. 100 points give 205.
        dimtab1cs2 = dimtab1cs2 * 2 + 5



        ComboBox4.EndUpdate()
    End Sub

    ''' <summary>
    ''' afflias mirrors CheckBox1 for use outside this handler.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            afflias = True
        Else
            afflias = False
        End If
    End Sub


    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Replaces the chart's first series, so Chart1 must already hold one. The new line plots
    ''' cumulvalprop(0) to cumulvalprop(N-1), where N is the number chosen in ComboBox5, e.g. "3"
    ''' plots three points at X = 1, 2 and 3.
    ''' </summary>
    Private Sub ComboBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox5.SelectedIndexChanged
        Chart1.Series.RemoveAt(0)



        Dim Serie1 As Series = New Series()
        Serie1.ChartType = SeriesChartType.Line


        Chart1.ChartAreas(0).AxisX.Minimum = 1
        Chart1.ChartAreas(0).AxisX.Interval = 1
        Dim j As Long
        For j = 0 To Long.Parse(CType(ComboBox5.SelectedItem, String)) - 1
            Serie1.Points.Add(New Double() {cumulvalprop(j)})
        Next


        ' The series is attached by name, so a chart area called "ChartArea1" must exist.
        Serie1.ChartArea = "ChartArea1"
        Chart1.Series.Add(Serie1)
    End Sub


    Private Sub ACP_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' The cluster count and the initialisation method are editable only while k-means is
    ''' requested.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then

            NumericUpDown1.Enabled = True
            ComboBox6.Enabled = True

        Else

            NumericUpDown1.Enabled = False
            ComboBox6.Enabled = False

        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

    End Sub

    ''' <summary>
    ''' The cap applies only when Interfacex is 2. The limit is sfp.NumShapes / sfpb.NumShapes, e.g.
    ''' 120 / 10 = 12, so choosing 13 resets the value to 12; that reset raises this event again,
    ''' and the check then passes.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged


        If Interfacex = 2 Then

            If LN = "FR" Then

                If Convert.ToDouble(NumericUpDown1.Value) > sfp.NumShapes / sfpb.NumShapes Then
                    MsgBox("Nombre de clusters trop important")
                    NumericUpDown1.Value = sfp.NumShapes / sfpb.NumShapes
                    Exit Sub
                End If
            Else
                If Convert.ToDouble(NumericUpDown1.Value) > sfp.NumShapes / sfpb.NumShapes Then
                    MsgBox("Too many clusters")
                    NumericUpDown1.Value = sfp.NumShapes / sfpb.NumShapes
                    Exit Sub
                End If

            End If

        End If

    End Sub


End Class
