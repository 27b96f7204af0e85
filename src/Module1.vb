' Holds program-wide state shared by the routines that drive up to three map controls
' (Principal.AxMap1 to AxMap3), each paired with a legend on the Contrôle form, plus routines that
' act on the layer chosen in those legends. Interfacex gates the extra maps: map 2 is touched only
' when it is 2 or 3, and map 3 only when it is 3. Attribute tables live in the tables collection
' under names made of a map digit ("0", "1", "2") followed by a layer handle. cletabsel2 and
' cletabsel3 hold such names. Removing a layer closes its tables, may delete its files and
' refreshes those keys.
Imports System.IO
Imports MapWinGIS
Imports MapWinInterfaces
Imports DataTable
Imports MapMorphy.Tables
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports AxMapWinGIS
Imports Accord
Imports Accord.Math
Imports Accord.Math.Convergence
Imports Accord.Statistics
Imports Accord.MachineLearning
Imports Accord.MachineLearning.Clustering
Imports Accord.Statistics.Testing
Imports Accord.Math.Distances
Imports Accord.Statistics.Bayes

Partial Module Module1

    Public cheminprojet As String
    Public mem As Integer
    Public mem1 As Integer
    Public mem2 As Integer
    Public mem3 As Integer
    Public split1 As Double
    Public split2 As Double
    Public extent1 As Extents
    Public extent2 As Extents
    Public extent3 As Extents
    Public history As Integer
    Public exhist As Extents
    Public selectok As Boolean
    Public m_GroupHandle As Integer
    Public m_layerhandle As Integer
    Public newtable As Table
    Public posit As Integer
    Public lay As Integer

    Public selposit As Integer
    Public sellay As Integer
    Public sellayb As Integer
    Public sellayc As Integer

    Public cont As Boolean
    Public model As Boolean
    Public model2 As Boolean
    Public princ As String
    Public mode As String
    Public memoaxmap1 As Integer
    Public memoaxmap2 As Integer
    Public memoaxmap3 As Integer
    Public memoindex1 As Integer
    Public memoindex2 As Integer
    Public memoindex3 As Integer
    Public axmap1ext As Extents
    Public axmap2ext As Extents
    Public axmap3ext As Extents
    Public histo1 As Boolean
    Public histo2 As Boolean
    Public histo3 As Boolean
    Public maxindex1 As Boolean
    Public maxindex2 As Boolean
    Public maxindex3 As Boolean
    Public maxhisto1 As Integer
    Public maxhisto2 As Integer
    Public maxhisto3 As Integer
    Public histodepart1 As Extents
    Public histodepart2 As Extents
    Public histodepart3 As Extents
    Public vueok As Boolean
    Public vueFnum As Integer
    Public vueEMnum As Integer
    Public vueEGnum As Integer
    Public menucontext3l As Boolean
    Public menucontext3g As Boolean
    Public p_shapefile As Shapefile
    Public labindex As Integer
    Public scale1 As Boolean
    Public axmapx As String
    Public prop18 As System.Drawing.Color
    Public shapes() As Integer
    Public shapes2() As Integer
    ''' <summary>
    ''' Array bounds are inclusive in VB, so this array has 10,001 slots (0 to 10000), allocated
    ''' when the module is first used.
    ''' </summary>
    Public shapes3(10000) As Integer
    ''' <summary>
    ''' These three have no As clause, so they are Object and take whatever is assigned to them
    ''' later.
    ''' </summary>
    Public shapes4
    Public shapescap
    Public result
    Public nom As String
    Public selnom As String
    Public firstcollision As Boolean = True
    Public firstqual As Boolean = True
    Public firstquantrel As Boolean = True
    ''' <summary>
    ''' Inclusive bounds again: 1,001 rows by 3 columns for each of these two arrays.
    ''' </summary>
    Public dist(1000, 2) As Double
    Public distec(1000, 2) As Double
    Public ident As Boolean
    Public newShapefile As Shapefile
    ''' <summary>
    ''' Entries are removed by t.Name in supprimerlacouche, which removes by key, so each table must
    ''' have been added with its own Name as the key.
    ''' </summary>
    Public tables As Collection = New Collection
    Public scheme As ColorScheme = New ColorScheme
    Public sFileName As String
    Public tabselect As Integer
    Public intersel As Boolean
    Public Interfacex As Integer
    Public index_sel1 As Integer
    Public index_sel2 As Integer
    Public index_sel3 As Integer
    ''' <summary>
    ''' These hold table names in the same map-digit-plus-handle form; supprimerlacouche refreshes
    ''' cletabsel2 and cletabsel3 but leaves cletabsel untouched.
    ''' </summary>
    Public cletabsel As String
    Public cletabsel2 As String
    Public cletabsel3 As String
    Public tabactif As Integer
    Public tablex As Table
    Public tablexa As Table
    Public tablex2b As Table
    Public tablex3b As Table

    Public requête As String
    Public positionToSearch As Integer
    ' Couleurs sélections
    Public cola As UInteger
    Public colb As UInteger
    Public colbpatcont As UInteger
    Public colbpatinter As UInteger
    Public colc As UInteger
    Public colP As UInteger
    Public colbut1 As System.Drawing.Color
    Public colbut2 As System.Drawing.Color
    Public colbut3 As System.Drawing.Color
    Public linGrBrush As LinearGradientBrush
    Public handleref As Long
    Public taillecat As Integer

    '  Variables Calc_StatsVect
    Public rowindex As Integer
    Public min As Double
    Public max As Double
    Public somme As Double
    Public médiane As Double
    Public étendue As Double
    Public moyenne As Double
    Public compte As Double
    Public variance As Double
    Public o As Double
    Public Et As Double
    Public vintergroupe As Double
    Public vintragroupe As Double
    Public xs As Integer
    Public ys As Integer
    Public jenks As Double
    Public tai As Double
    Public nbclasse As Integer
    Public epaiss As Double
    Public taille As Double

    Public shapeu As Integer
    Public memocoulinvers As Boolean
    Public memodegrad As Integer
    Public memopersocolbut1 As System.Drawing.Color
    Public memopersocolbut2 As System.Drawing.Color
    Public tr_int As Single
    Public tr_cont As Single
    Public surfprop As Double
    Public champqual As Integer
    Public Ajustement As New Ajustement
    Public memorandom As Boolean
    Public memodiscret As Integer
    Public memoclasse As Integer
    Public mesureok As Boolean
    Public numdist As Long
    Public totaldist As Double
    Public draw_hndl1 As Integer
    Public capturex As Shapefile
    Public capturex2 As Shapefile
    Public mesureligne As Shapefile
    Public layerhandleligne As Integer
    Public memocapture As String
    Public deplacement As Boolean
    Public fldindexx As Integer
    Public fldindexy As Integer
    Public typemesure As String
    Public ptind As Double
    Public XY_x As Double
    Public XY_y As Double
    Public loc2_hndl As Integer
    Public loc3_hndl As Integer
    Public loc4_hndl As Integer
    Public loc5_hndl As Integer
    Public loc6_hndl As Integer
    Public table_vuesel As Boolean
    Public jaune As UInteger
    Public nomtable As String
    Public activshapefile As Shapefile = New ShapefileClass()
    Public selshapefile As Shapefile = New ShapefileClass()
    Public selshapefile2 As Shapefile = New ShapefileClass()
    Public selshapefile3 As Shapefile = New ShapefileClass()

    Public editmode As Boolean
    Public rowsel As Integer
    Public colsel As Integer
    Public colsel2 As Integer
    Public colsel3 As Integer
    Public colsel4 As Integer
    Public coljointure As Integer
    Public lignejointure As Integer
    Public calchamp As Integer
    Public champfonc As String
    Public typfonc As Integer
    Public chemgrille As String
    Public geochamp As Integer
    Public modetable As Integer 'modetable 0 : fenêtre tableau est ouverte  modetable 1 : calcul exterieur
    Public errortable As Boolean 'tableau d'erreur décimales
    Public tfig As Integer
    Public idcible As Integer
    Public tableouverte As Boolean
    Public tableopen As Boolean
    Public nouvellesel As Boolean
    Public clicdown As Boolean
    Public dblclicksplit1 As Boolean
    Public dblclicksplit2 As Boolean
    Public grilleok As Boolean = False
    Public ouverture As Boolean = False
    ''' <summary>
    ''' With no As clause these are Object variables holding a boxed Color: near-white and light
    ''' grey.
    ''' </summary>
    Public colorFonce = Color.FromArgb(254, 254, 254)
    Public colorClair = Color.FromArgb(200, 200, 200)
    Public Rblanc As Integer = 0
    Public Gblanc As Integer = 0
    Public Bblanc As Integer = 132

    Public RbleuC As Integer = 0
    Public GbleuC As Integer = 116
    Public BbleuC As Integer = 228

    Public RbleuF As Integer = 254
    Public GbleuF As Integer = 0
    Public BbleuF As Integer = 0
    Public quitta As Boolean = False
    Public quittb As Boolean = False
    Public ouvrir As Boolean = False
    Public sfp0 As Shapefile = New ShapefileClass
    Public listq(5) As String
    Public mesur As Boolean
    ''' <summary>
    ''' Each of these memotab arrays is 21 by 6 because of the inclusive bounds.
    ''' </summary>
    Public memotab1(20, 5) As Double
    Public memotab2(20, 5) As Double

    Public memofillsurf As Boolean

    Public memotab3(20, 5) As Double

    ''' <summary>
    ''' This is 10,001 by 257 strings, and the three fonc arrays below have 1,000,001 elements each;
    ''' all of them are allocated up front when the module initialises.
    ''' </summary>
    Public tableau(10000, 256) As String
    Public tabemprise(4, 1) As String
    Public tabliais0(1, 1) As String
    Public fonc0(1000000) As Double
    Public fonc1(1000000) As Long
    Public fonc2(1000000) As String
    Public clictable As Boolean

    Public idlist1 As Integer
    Public shpview As Shapefile
    Public idview As Integer
    Public start As Boolean

    Private WithEvents BindingContext As Object
    Public codeselect As String
    Public codeactiv As String
    Public m_GroupHandle1 As Integer
    Public posit1 As Integer

    Public pattern As LinePattern = New LinePatternClass
    Public handle1 As Integer
    Public segm As LineSegment = New LineSegmentClass
    Public clicd As Boolean

    Public maxxg As Double
    Public minxg As Double
    Public maxyg As Double
    Public minyg As Double

    Public statind20 As String
    Public compteur2 As Integer
    Public modetrack As Boolean
    Public isonav As String
    Public cd As Long

    Public ajusttaille As Boolean
    Public id100 As Double
    Public memolist As Integer
    Public layw As Integer

    Public shapepolygon As Shape = New ShapeClass
    Public locmodel_hndl
    Public moyindex As Integer
    Public indexligne As Integer
    Public col_ligne As UInteger
    Public col_lignePatcont As UInteger
    Public col_lignePatinter As UInteger
    Public col_fle As UInteger
    Public segm_MS As Integer
    Public segm_MI As Integer

    ' Variables Fillsurfaces
    Public memfillsurf As Boolean
    Public fcolor As UInteger
    Public fcolorbis As UInteger
    Public fcont As Boolean
    Public fepaiss As Integer
    Public fimage As Integer
    Public fpsize As Integer
    Public ffill As Boolean
    Public lfill As Boolean

    Public nbindiv2 As Long
    Public layenreg As Integer
    Public P_Shapefileenreg As Shapefile
    Public layenreg2 As Integer
    Public P_Shapefileenreg2 As Shapefile

    Public nbmaillepub As Integer
    Public fichiers As String
    Public nomproj As String

    Public chainX As String

    Public MSaxmap1_1 As String
    Public MSaxmap2_1 As String
    Public MSaxmap1_2 As String
    Public MSaxmap2_2 As String


    ''' <summary>
    ''' Shows the layer context menu at the cursor and enables the export item only when the active
    ''' layer's file path contains one of three image-layer markers.
    ''' </summary>
    Sub menucontext1()
        Dim px As Double = System.Windows.Forms.Control.MousePosition.X
        Dim py As Double = System.Windows.Forms.Control.MousePosition.Y
        Dim cl As String
        ' layactif runs first because activshapefile is read right after it.
        layactif()
        cl = activshapefile.Filename

        ' IndexOf is case-sensitive, so the second test matches only the lowercase spelling
        ' "images_EG". Or evaluates all three tests.
        If cl.IndexOf("Images_EM") >= 0 Or cl.IndexOf("images_EG") >= 0 Or cl.IndexOf("Images_MS") >= 0 Then
            Contrôle.ExporterLesSourcesToolStripMenuItem1.Enabled = True
            ' The path is stored in the form's Name property in both branches, so Name always
            ' holds the path of the layer the menu was last opened for.
            Contrôle.Name = cl
        Else
            Contrôle.ExporterLesSourcesToolStripMenuItem1.Enabled = False
            Contrôle.Name = cl
        End If
        ' MousePosition is in screen coordinates, which Show(x, y) expects. The Double values are
        ' narrowed to Integer in the call.
        Contrôle.ContextMenuStrip3l.Show(px, py)
    End Sub
    ''' <summary>
    ''' These two routines open the other two context menus at the cursor in the same way, without
    ''' any layer check.
    ''' </summary>
    Sub menucontext2()
        Dim px As Double = System.Windows.Forms.Control.MousePosition.X
        Dim py As Double = System.Windows.Forms.Control.MousePosition.Y
        Contrôle.ContextMenuStrip3v.Show(px, py)
    End Sub
    Sub menucontext3()
        Dim px As Double = System.Windows.Forms.Control.MousePosition.X
        Dim py As Double = System.Windows.Forms.Control.MousePosition.Y
        Contrôle.ContextMenuStrip3g.Show(px, py)
    End Sub


    ''' <summary>
    ''' Zooms a map to the layer selected in its legend, choosing the map from the legend tab that
    ''' takes focus.
    ''' </summary>
    Sub zoomsurlacouche()
        ' Focus is a method call here. It tries to move input focus to the tab page and returns
        ' whether that worked, so this test both changes focus and decides whether map 1 zooms.
        If Contrôle.TabControl1.TabPages(0).Focus Then
            Principal.AxMap1.ZoomToLayer(Contrôle.Legend1.SelectedLayer)
        End If
        ' Map 2 and map 3 are considered only when Interfacex shows that those maps are in use.
        If Interfacex = 2 Or Interfacex = 3 Then
            If Contrôle.TabControl1.TabPages(1).Focus Then
                Principal.AxMap2.ZoomToLayer(Contrôle.Legend2.SelectedLayer)
            End If
        End If
        If Interfacex = 3 Then
            If Contrôle.TabControl1.TabPages(2).Focus Then
                Principal.AxMap3.ZoomToLayer(Contrôle.Legend3.SelectedLayer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected layer of the map whose tab is selected (SelectedIndex 0, 1 or 2) and
    ''' closes that layer's attribute tables. For map 1 only, it also deletes the shapefile's files
    ''' when they sit under the project's Image_ prefix.
    ''' </summary>
    Sub supprimerlacouche()
        Dim index As Integer
        Dim handle As Integer
        Dim sfp As Shapefile
        Dim filename As String
        Dim nomcouche As String
        layactif()
        ' The current selection is cancelled before removal when its code equals the active
        ' layer's code.
        If codeselect = codeactiv Then annulselect()
        If Contrôle.TabControl1.SelectedIndex = 0 Then

            ' LayerPosition followed by LayerHandle turns the legend's selected layer into its map
            ' handle by way of its position.
            index = Principal.AxMap1.LayerPosition(Contrôle.Legend1.SelectedLayer)
            handle = Principal.AxMap1.LayerHandle(index)

            ' The new Shapefile is replaced at once by the map's own object. Only its Filename is
            ' used, and it is captured before the layer leaves the legend.
            sfp = New Shapefile
            sfp = Principal.AxMap1.get_GetObject(handle) 'ActiveSHPFILE
            filename = sfp.Filename
            Contrôle.Legend1.Layers.Remove((handle))
            Contrôle.Legend1.Refresh()
            Contrôle.Legend1.Update()
            ' Walks the 1-based Collection from the end so that removing an item does not shift
            ' the indexes still to be visited. A table belongs to this layer when its name is "0"
            ' plus the handle, so handle 7 gives "07".
            For f As Integer = tables.Count To 1 Step -1
                Dim t As Table = New Table
                t = CType(tables.Item(f), Table)
                nomtable = t.Name
                If nomtable = "0" & handle Then
                    ' Once run, Resume Next stays in force until an On Error GoTo 0 is reached, so
                    ' failures in Remove or Close are passed over.
                    On Error Resume Next
                    tables.Remove((t.Name))
                    t.Close()
                End If
            Next f
            ' InStr returns a 1-based position, or 0 when the text is absent, and any nonzero
            ' result counts as True. So only paths containing PathPROJET followed by \Image_ get
            ' their files deleted.
            If InStr(filename, PathPROJET & "\Image_") Then ' returns an integer
                Dim ext As String
                Dim extension As String
                Dim extension2 As String
                Dim extension3 As String
                Dim extension4 As String
                Dim extension5 As String
                Dim extension6 As String
                ' Drops the last four characters, the dot and three-letter extension of a .shp
                ' path, so "Image_a.shp" becomes "Image_a". The six companion file names are built
                ' from that base.
                ext = Left(filename, Len(filename) - 4)
                extension = ext & ".shp"
                extension2 = ext & ".dbf"
                extension3 = ext & ".shx"
                extension4 = ext & ".mwd"
                extension5 = ext & ".mwx"
                extension6 = ext & ".prj"
                ' Error trapping is restored before the deletes, so a failing File.Delete raises
                ' an error instead of being skipped.
                On Error GoTo 0
                If System.IO.File.Exists(extension) Then
                    File.Delete(extension) ' On supprime
                End If
                If System.IO.File.Exists(extension2) Then
                    File.Delete(extension2) ' On supprime
                End If
                If System.IO.File.Exists(extension3) Then
                    File.Delete(extension3) ' On supprime
                End If
                If System.IO.File.Exists(extension4) Then
                    File.Delete(extension4) ' On supprime
                End If
                If System.IO.File.Exists(extension5) Then
                    File.Delete(extension5) ' On supprime
                End If
                If System.IO.File.Exists(extension6) Then
                    File.Delete(extension6) ' On supprime
                End If
            End If
        End If
        If Interfacex = 2 Or Interfacex = 3 Then
            If Contrôle.TabControl1.SelectedIndex = 1 Then


                index = Principal.AxMap2.LayerPosition(Contrôle.Legend2.SelectedLayer)
                handle = Principal.AxMap2.LayerHandle(index)

                ' Map 2 repeats the map 1 steps with the table prefix "1" but deletes no files.
                sfp = New Shapefile
                sfp = Principal.AxMap2.get_GetObject(handle) 'ActiveSHPFILE
                Contrôle.Legend2.Layers.Remove((handle))
                Contrôle.Legend2.Refresh()
                Contrôle.Legend2.Update()

                For f As Integer = tables.Count To 1 Step -1
                    Dim t2 As Table = New Table
                    t2 = CType(tables.Item(f), Table)
                    nomtable = t2.Name
                    If nomtable = "1" & handle Then
                        On Error Resume Next
                        tables.Remove((t2.Name))
                        t2.Close()
                    End If
                Next f
                On Error GoTo 0
                'changement des cletabsel2 lors de la supression d'une couche dans  AXMAP2
                Contrôle.Legend2.Update()
                Contrôle.Legend2.Refresh()
                ' The remaining layers are scanned to point cletabsel2 at the table name of an
                ' image layer still on map 2. When several layers match, the last one in layer
                ' order wins. When none match, the old value is kept.
                For i = 0 To Contrôle.Legend2.Map.NumLayers - 1
                    Dim hndl As Integer = Contrôle.Legend2.Map.LayerHandle(i)
                    nomcouche = Contrôle.Legend2.Map.LayerName(hndl)
                    Dim ind As String
                    ' LastIndexOf gives -1 when the name has no " (" suffix; otherwise the name is
                    ' cut just before it, so "Images_EM (2)" becomes "Images_EM". The position is
                    ' stored in a String and converted back by CInt.
                    ind = nomcouche.LastIndexOf(" (")
                    If CInt(ind) >= 0 Then nomcouche = Microsoft.VisualBasic.Left(nomcouche, ind)

                    If nomcouche = "Images_EM" Or nomcouche = "Images_MS" Then
                        cletabsel2 = "1" & hndl
                    End If
                Next i
            End If
        End If
        If Interfacex = 3 Then
            If Contrôle.TabControl1.SelectedIndex = 2 Then


                ' Map 3 follows the map 2 steps with the table prefix "2".
                index = Principal.AxMap3.LayerPosition(Contrôle.Legend3.SelectedLayer)
                handle = Principal.AxMap3.LayerHandle(index)
                sfp = New Shapefile
                sfp = Principal.AxMap3.get_GetObject(handle) 'ActiveSHPFILE
                Contrôle.Legend3.Layers.Remove((handle))
                Contrôle.Legend3.Refresh()
                Contrôle.Legend3.Update()

                For f As Integer = tables.Count To 1 Step -1
                    Dim t3 As Table = New Table
                    t3 = CType(tables.Item(f), Table)
                    nomtable = t3.Name
                    If nomtable = "2" & handle Then
                        On Error Resume Next
                        tables.Remove((t3.Name))
                        t3.Close()
                    End If
                Next f
                On Error GoTo 0
                Contrôle.Legend3.Update()
                Contrôle.Legend3.Refresh()
                ' cletabsel3 takes the name "2" plus the handle of the last remaining layer whose
                ' trimmed name equals images_EG exactly. If there is no such layer, it keeps its
                ' previous value.
                For i = 0 To Contrôle.Legend3.Map.NumLayers - 1
                    Dim hndl As Integer = Contrôle.Legend3.Map.LayerHandle(i)
                    nomcouche = Contrôle.Legend3.Map.LayerName(hndl)
                    Dim ind As String
                    ind = nomcouche.LastIndexOf(" (")
                    If CInt(ind) >= 0 Then nomcouche = Microsoft.VisualBasic.Left(nomcouche, ind)

                    If nomcouche = "images_EG" Then
                        cletabsel3 = "2" & hndl
                    End If
                Next i
            End If
        End If
    End Sub

End Module
