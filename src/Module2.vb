Imports System.IO
Imports System.Data.OleDb
Imports MapWinGIS
Imports MapWindow
Imports MapWinInterfaces
Imports MapWinGeoProc
''' <summary>
''' Every member here is process-wide state shared by all forms. A value set in one place is seen
''' everywhere.
''' </summary>
Module Module2

    'VARIABLES GLOBALES

    'gestion du nombre d'itérations sur les dialogues
    Public cpiter As Integer
    Public auto As Integer

    Public g_MapWin As MapWindow.Interfaces.IMapWin

    Public mydatarowz As Data.DataRow

    Public iddatagrid As Integer

    'Index des tableaux des images séléctionnées

    Public indexajust As Integer
    Public indexajust2 As Integer
    Public indexajust3 As Integer

    'Index de sauvegarde des anciens index tendant vers les valeurs maximales atteintes pendant l'interpolation par IDW

    Public indexmax As Integer
    Public indexmax2 As Integer
    Public indexmax3 As Integer


    Public li As Long

    Public nbptot As Integer ' nb de points dans les shapefiles du 1è type
    Public nblignetot As Integer 'nombre de lignes dans les shapefiles du 2è type
    Public nblignetotgraph As Integer
    Public acpliais As Integer 'identifieur spécifique aux shapefiles test provenant de l'ACP
    Public acpliaisbol As Boolean 'tag lorsque le lieu a été identifié comme source de liaisons test
    Public acpillbol As Boolean 'tag lorsque le lieu a été identifié comme source d'illustrations pour l'ACP
    Public acpillust As Integer 'identifieur pour le lieu source d'illustations pour l'ACP

    'variables servant à nommer les champs dans les shapefiles et à désigner l'index de ces champs

    Public fieldpoint As String
    Public fieldpolyline As String
    Public fieldpolygone As String
    Public fieldpoint_I As String
    Public fieldpolyline_I As String
    Public fieldpolygone_I As String
    Public fieldpoint_Ic As String
    Public fieldpolyline_Ic As String
    Public fieldpolygone_Ic As String
    Public fieldpolygone_Icg As String
    Public fieldpoint_Id As String
    Public fieldpolyline_Id As String
    Public fieldpolygone_Id As String
    Public fieldpointID As Integer
    Public fieldpolylineID As Integer
    Public fieldpolygoneID As Integer
    Public fieldpointIDc As Integer
    Public fieldpolylineIDc As Integer
    Public fieldpolygoneIDc As Integer
    Public fieldpolygoneIDcg As Integer
    Public fieldpointIDd As Integer
    Public fieldpolylineIDd As Integer
    Public fieldpolygoneIDd As Integer
    Public fieldpointIDe As Integer
    Public fieldpointL As String
    Public fieldpointID_L As Integer
    Public fieldpointID_I As Integer
    Public fieldpolylineID_I As Integer
    Public fieldpolygoneID_I As Integer
    Public fieldpointID_Ic As Integer
    Public fieldpolylineID_Ic As Integer
    Public fieldpolygoneID_Ic As Integer
    Public fieldpolygoneID_Icg As Integer
    Public fieldpointID_Id As Integer
    Public fieldpolylineID_Id As Integer
    Public fieldpolygoneID_Id As Integer
    Public fieldpoint_loc As String
    Public fieldpointID_loc As Integer

    'chemins des fichiers venant d'un module de transformation
    Public chemref As String
    Public chemimg As String
    Public chemshpverstps As String
    Public chemloc As String
    Public chemG1 As String
    Public chemG2 As String
    Public chemG1geo As String

    'tableau des interpolations avec échelle en cm
    Public interpol1cm(,) As String

    'variables servant à nommer les champs dans les shapefiles secondaires
    Public fieldpointb As String
    Public fieldpolylineb As String
    Public fieldpolygoneb As String
    Public fieldpointIDb As Integer
    Public fieldpolylineIDb As Integer
    Public fieldpolygoneIDb As Integer
    Public fieldpointc As String
    Public fieldpolylinec As String
    Public fieldpolygonec As String
    Public fieldpolygonecg As String
    Public fieldpointd As String
    Public fieldpolylined As String
    Public fieldpolygoned As String
    Public fieldpointe As String


    Public osl As Boolean 'tag utilisé dans la régression pour déterminer si la régression est linéaire ou non linéaire
    Public ref As Boolean 'tag utilisé dans la régresion pour déterminer le type de densité

    Public shapex As Long 'longueur du type Long au format MapWinGIS
    Public posdeb As Integer 'déclaration de la position du premier caractère du point dans le tps pour COORD dans un MTD (Noir et Blanc)
    Public posdebb As Integer 'la même chose pour la couleur
    Public ch As String 'variable associée à posdeb
    Public chb As String 'la même chose pour la couleur
    ''' <summary>
    ''' In VB.NET this declaration makes both xc and yc Double.
    ''' </summary>
    Public xc, yc As Double 'coordonnées du point sur le contour du tps pour les modèles MTD (Noir et Blanc)
    Public outputpath As String 'chemin de sauvegarde
    Public s As MapWinGIS.Shape 'variable associé à un type Shape de MapWinGIS
    Public sb As MapWinGIS.Shape 'la même chose pour la couleur
    Public l As Long 'variable associée à un Long
    Public l2 As Long 'idem
    Public lb As Long 'la même chose pour la couleur
    Public coord As String 'variable de sauvegarde des coordonnées
    Public coordb As String 'la même chose pour la couleur
    Public cocof As Long
    Public chemtemp As String '-> url5 dans l'instruction Excel-like d'exportation de données d'un shapefile dans le chemin d'une table de données
    Public chemtemp2 As String '-> url6 dans l'instruction Excel-like d'exportation de données d'un shapefile dans le chemin d'une table de données

    ''' <summary>
    ''' An empty string means no project is open, and majproj exits on it. Module1 appends "\Image_"
    ''' and "\Données interpolées" to this path, so it must not end with a backslash.
    ''' </summary>
    Public PathPROJET As String 'Chemin du projet
    Public PathNUM As String 'Chemin des données numériques traitées
    Public valid As Integer
    'Déclaration de la position de l'élément courant de la table2
    'The current table2 element position

    Public litab4 As Long
    'Déclaration des objets à utiliser dans la suite du code


    Public myDataTable As System.Data.DataTable
    Public mydatatable2 As System.Data.DataTable
    Public mydatatable3 As System.Data.DataTable
    Public datacrois As System.Data.DataTable

    Public param As Double 'paramètre d'interpolation de Shepard
    Public param2 As Double 'paramètre de recherche dynamique
    Public statind2 As String 'paramètre de recherche dynamique
    Public statind3 As String 'paramètre de recherche dynamique

    Public nbc0 As Double 'Valeur maximale des colonnes des shapefiles de points
    Public nbl0 As Double
    Public nbc As Double 'Valeur maximales des lignes des shapefiles de points
    Public nbl As Double
    Public deb0 As Long  'Valeur maximale des cases des fichiers .hdr
    Public deb As Long

    'valeur du champ z;
    Public fieldz As String 'variable nom du champ z du shapefile de points
    Public fieldIDz As Integer 'variable index du champ z du shapefile de points
    Public fieldzI As String 'variable nom du champ z du shapefile de points après interpolation
    Public fieldIDzI As Integer  'variable index du champ z du shapefile de points après interpolation

    'variables servant au zoom sur le fichier de points du init_point
    Public xmax As Double
    Public xmin As Double
    Public ymin As Double
    Public ymax As Double
    Public crois1 As Integer
    Public crois2 As Integer
    Public tlbButton As MapWindow.Interfaces.ToolbarButton
    Public Fajust As String 'nom du fichier de point issu de l'ajustement
    Public listaj As String 'nom du fichier de point issu de l'ajustement marqué "Z"
    Public pathajust As String 'path pour les fichiers d'ajustement
    Public nbtablist1 As Integer 'nombre de colonnes du tableau des g1
    Public nbtablist2 As Integer 'nombre de colonnes du tableau des g2
    Public nbtablist3 As Integer 'nombre de colonnes du tableau des Sij
    Public résolution As Integer 'résolution de l'image cible en pixel
    Public surfmaille0 As Double 'surface de maille des compte-rendus de tendance géophysiques
    Public surfmaille1 As Double 'surface de maille des compte-rendus de tendance géographiques
    ''' <summary>
    ''' tab1ics and the arrays below it without an initializer are Nothing until assigned.
    ''' </summary>
    Public tab1ics As Double() ' mayeur de tablist1, sert à ranger les valeurs maximales trouvées par le critère itératif de Shepard
    Public tab1ics2 As Double() ' mayeur de tablist1, sert à ranger les valeurs maximales trouvées par le critère itératif de Shepard
    Public SERIZcs As String()
    Public SERIZlm As String()
    Public SERIZcm As String()
    Public SERIZcs2 As String()
    Public errorinterpol As Boolean
    Public tabcoordcs As String() 'tableau des coordonnées
    Public indexnom As Long
    Public individu2 As Double
    Public ancienfieldPOINTID_I As String
    Public imageliais As String
    Public dimtab1cs2 As Long
    ''' <summary>
    ''' These are created as empty Shapefile objects when the module is first accessed, so they
    ''' start as instances rather than Nothing. The Shapefile fields declared without New, in
    ''' Module1, start as Nothing.
    ''' </summary>
    Public sfp As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfpvertps As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfploc As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfploc2 As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfag_P As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfag_PP As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfacg_P As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfACP_P As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public TestACP_P As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public grilleACP As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public IllustrationsACP As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public newshapefilex As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public axes As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public SHPFILEHULL As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public axestest As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public Droitreg As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public DroitS1 As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public bordure As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public pMyShapeFilebord As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public pMyShapeFileaxes As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public pMyShapeFileCluster As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfagal_L As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public shpgrille As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public shpgrillegeo As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public shpgrillegeo2 As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public shpgrillec As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public shpgrilleACP As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfl As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfs As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfpb As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sflb As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfsb As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfsc As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfsc2 As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfsg As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfsg1 As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfpe As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfz As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    ''' <summary>
    ''' Starts as an empty table with no columns.
    ''' </summary>
    Public mydatatablez As System.Data.DataTable = New System.Data.DataTable

    Public sfpajust As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfpplus As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfpplusgeo As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    ''' <summary>
    ''' Bounds are inclusive in VB, so 0 To 255 gives 256 slots.
    ''' </summary>
    Public maxsel(0 To 255) As String
    Public sfx As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfliasmodel As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    ''' <summary>
    ''' New Integer(0, 0) {} is a 1 x 1 array, so element (0, 0) can be read as 0 before any resize.
    ''' </summary>
    Public modela(,) As Integer = New Integer(0, 0) {}
    Public modelb(,) As Integer = New Integer(0, 0) {}
    Public shapillust As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfgrillemodel As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public illustr(,) As Integer = New Integer(0, 0) {}
    ''' <summary>
    ''' Each of these arrays holds 21 entries, indices 0 to 20. Index 21 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public tabchemillust(0 To 20) As String
    Public tabchemgeo(0 To 20) As String
    Public tabhndillust(0 To 20) As Integer
    Public tabhndgeo(0 To 20) As Integer
    Public tabhndliai(0 To 20) As Integer
    Public shapillust2 As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public shapillustgraph As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public illustrgraph(,) As Integer = New Integer(0, 0) {}
    Public modelgraph(,) As Integer = New Integer(0, 0) {}
    Public IMGliaisACP(,) As Double = New Double(0, 0) {}
    ''' <summary>
    ''' New Double(1, 1) {} is a 2 x 2 array of four zeros, not an empty array.
    ''' </summary>
    Public indobcs(,) As Double = New Double(1, 1) {}
    Public interpol1cs(,) As Double = New Double(1, 1) {}
    Public indobcs2(,) As Double = New Double(1, 1) {}
    Public interpol1cs2(,) As Double = New Double(1, 1) {}
    Public indobcm(,) As Double = New Double(1, 1) {}
    Public indobcm2(,) As String = New String(1, 1) {}
    Public tab3i(,) As String = New String(1, 1) {}
    ''' <summary>
    ''' Each list holds 51 entries, indices 0 to 50.
    ''' </summary>
    Public tablist1(0 To 50) As String
    Public tablist3(0 To 50) As String
    Public tablist2(0 To 50) As String
    Public sfagcs_S As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfagcs_SG As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfagel_L As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfagcm_S As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public transfert(,) As Double = New Double(1, 1) {}
    Public tab10cs(,) As Double = New Double(1, 1) {}
    Public tab10cs2(,) As Double = New Double(1, 1) {}
    Public dist2(,) As Double = New Double(1, 1) {}
    Public sfexplo As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public sfexplo_mod As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
    Public tabxml(,) As String = New String(1, 1) {}
    Public delta(,) As Double = New Double(1, 1) {}
    Public retourmat(,) As Double = New Double(1, 1) {}
    Public SymSURFACE As SymSURFACE = New SymSURFACE


    ''' <summary>
    ''' Lists the project folder and builds a display name for each entry, adding a
    ''' language-dependent suffix to the names taken as directories.
    ''' </summary>
    Sub majproj()

        ' GetFileSystemEntries throws on an empty path, so an unset project is skipped here.
        If PathPROJET = "" Then
            Exit Sub
        End If

        ' Obtenir le tableau des éléments contenus dans le chemin d'accès
        Dim tabrep() As String = System.IO.Directory.GetFileSystemEntries(PathPROJET)
        Dim i As Integer
        Dim repname As String
        ' For an empty folder GetUpperBound(0) is -1 and the loop does not run.
        For i = 0 To tabrep.GetUpperBound(0)
            repname = System.IO.Path.GetFileName(tabrep(i))
            ' Any name without a dot is treated as a directory. So a folder named "v1.2" counts as
            ' a file, and a file without an extension counts as a directory.
            If Not repname.Contains(".") Then
                ' Any LN other than "FR" gets the English suffix.
                If LN = "FR" Then
                    repname = repname + " (rep.)"
                Else : repname = repname + " (dir.)"
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both forms are re-enabled, but only Principal is shown. Contrôle keeps its current
    ''' visibility.
    ''' </summary>
    Sub menuson()
        Principal.Enabled = True
        Contrôle.Enabled = True
        Principal.Show()
    End Sub

End Module
