' Fills the attribute table windows and the Identifier window from the selected shapefile layers.
' selectab copies every field and shape of a shapefile into a new DataTable and binds it to a
' Table form taken from tables by a string key. It then mirrors the shapefile's selection onto
' grid rows and writes a selected-count status line. maj_ident reads the selection held in
' selshapefile, the shapes index array and myClass to fill the Identifier form's attribute,
' geometry and image views. IntegerToColor splits a packed integer into ARGB bytes. Both subs read
' state that is not declared in these procedures, such as nom, lay, tabactif, LN and rowsel.
Imports MapWinGIS
Imports System.IO
Imports System.Runtime
Imports System.Text
Imports Accord.Math
Imports Accord.Statistics.Analysis
Imports Accord.MachineLearning
Imports MapWinGeoProc


Partial Module Module1

	''' <summary>
	''' Refreshes the grid of one or two Table windows. When nom names one of the three image
	''' layers, intersel is True and Interfacex is 3, it loads selshapefile3 into the table keyed
	''' cletabsel2 and selshapefile2 into the table keyed cletabsel3. Otherwise it loads the
	''' shapefile of layer lay, from the map chosen by tabactif, into the table whose key is
	''' tabactif followed by lay.
	''' </summary>
	Sub selectab()

		' The Err1 block styles all three tables, so each starts as a new instance and is replaced
		' only by the branch that uses it.
		Dim selectedTable1 As New Table

		Dim selectedTable2 As New Table

		Dim selectedTable3 As New Table


		layactif()
		tabact()

		' charge le tableau sélectionné dans le gestionnaire de tableaux

		Dim pp As Integer

		Dim tabsel As New DataTable

		Dim tabsel2 As New DataTable

		Dim newrow As DataRow

		Dim dd As Shapefile = New Shapefile

		Dim cletab As String

		If (nom = "Images_EM" Or nom = "images_EG" Or nom = "Images_MS") And intersel = True And Interfacex = 3 Then

			' From here any runtime error, such as a failed lookup in tables or a bad row index,
			' jumps to Err1. Err1 is also reached by falling through after a normal run.
			On Error GoTo Err1

			selectedTable2 = tables(cletabsel2)

			' Integer fields become Int64 columns, double fields become Double, and every other
			' field type becomes String. Column order matches field order, so CellValue(j, i)
			' lands in column j.
			For i As Integer = 0 To selshapefile3.NumFields - 1

				If selshapefile3.Field(i).Type = FieldType.INTEGER_FIELD Then

					tabsel.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Int64"))

				ElseIf selshapefile3.Field(i).Type = FieldType.DOUBLE_FIELD Then

					tabsel.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.Double"))

				Else

					tabsel.Columns.Add(selshapefile3.Field(i).Name, Type.GetType("System.String"))

				End If

			Next

			' One row is added per shape, in shape order, so row k is filled from shape k.
			For i As Integer = 0 To selshapefile3.NumShapes - 1

				newrow = tabsel.NewRow()

				For j As Integer = 0 To selshapefile3.NumFields - 1

					newrow(j) = selshapefile3.CellValue(j, i)

				Next

				tabsel.Rows.Add(newrow)

			Next

			selectedTable2.DataGridView1.DataSource = tabsel

			selectedTable2.DataGridView1.ClearSelection()

			selectedTable2.ToolStripButton2.Enabled = True

			selectedTable2.ToolStripButton3.Enabled = True

			' Row k is selected only when shape k is selected, which relies on rows having been
			' added in shape order.
			For k As Integer = 0 To selshapefile3.NumShapes - 1

				If selshapefile3.ShapeSelected(k) = True Then

					selectedTable2.DataGridView1.Rows(k).Selected = True

				End If

			Next

			' rowsel must be a valid row index. Otherwise the error jumps to Err1, and the status
			' text and the second table are skipped.
			selectedTable2.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

			If LN = "FR" Then

				' For example, 3 selected of 120 shapes gives "3 sur 120 sélectionné(s)".
				selectedTable2.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " sur " & selshapefile3.NumShapes.ToString & " sélectionné(s)"

			Else

				selectedTable2.ToolStripStatusLabel1.Text = selshapefile3.NumSelected.ToString & " our of " & selshapefile3.NumShapes.ToString & " selected"

			End If

			' charge le tableau sélectionné dans le gestionnaire de tableaux

			On Error GoTo Err1

			' Same steps as above, applied to selshapefile2 and the table keyed cletabsel3.
			selectedTable3 = tables(cletabsel3)

			For i As Integer = 0 To selshapefile2.NumFields - 1

				If selshapefile2.Field(i).Type = FieldType.INTEGER_FIELD Then

					tabsel2.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Int64"))

				ElseIf selshapefile2.Field(i).Type = FieldType.DOUBLE_FIELD Then

					tabsel2.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.Double"))

				Else

					tabsel2.Columns.Add(selshapefile2.Field(i).Name, Type.GetType("System.String"))

				End If

			Next

			For i As Integer = 0 To selshapefile2.NumShapes - 1

				newrow = tabsel2.NewRow()

				For j As Integer = 0 To selshapefile2.NumFields - 1

					newrow(j) = selshapefile2.CellValue(j, i)

				Next

				tabsel2.Rows.Add(newrow)

			Next

			selectedTable3.DataGridView1.DataSource = tabsel2

			selectedTable3.DataGridView1.ClearSelection()

			selectedTable3.ToolStripButton2.Enabled = True

			selectedTable3.ToolStripButton3.Enabled = True

			For k As Integer = 0 To selshapefile2.NumShapes - 1

				If selshapefile2.ShapeSelected(k) = True Then

					selectedTable3.DataGridView1.Rows(k).Selected = True

				End If

			Next

			selectedTable3.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

			If LN = "FR" Then

				selectedTable3.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " sur " & selshapefile2.NumShapes.ToString & " sélectionné(s)"

			Else

				selectedTable3.ToolStripStatusLabel1.Text = selshapefile2.NumSelected.ToString & " our of " & selshapefile2.NumShapes.ToString & " selected"

			End If

			' Rafraichir le tableau sélectionné dans le gestionnaire de tableaux

			selectedTable2.DataGridView1.Update()

			selectedTable2.Update()

			selectedTable3.DataGridView1.Update()

			selectedTable3.Update()

		Else

			' The key is the map index followed by the layer handle, so tabactif 1 and lay 4 give
			' "14". It is compared with cletabsel below to tell whether this table belongs to the
			' selected layer.
			cletab = tabactif.ToString & lay.ToString

			selectedTable1.Name = cletab

			selectedTable1.Text = nom

			' charge le tableau sélectionné dans le gestionnaire de tableaux

			On Error GoTo Err1

			selectedTable1 = tables(cletab)

			' tabactif 0, 1 or 2 picks AxMap1, AxMap2 or AxMap3. Any other value leaves dd as the
			' new Shapefile created above.
			If tabactif = 0 Then dd = Principal.AxMap1.get_GetObject(lay)
			If tabactif = 1 Then dd = Principal.AxMap2.get_GetObject(lay)
			If tabactif = 2 Then dd = Principal.AxMap3.get_GetObject(lay)

			For i As Integer = 0 To dd.NumFields - 1

				If dd.Field(i).Type = FieldType.INTEGER_FIELD Then

					tabsel.Columns.Add(dd.Field(i).Name, Type.GetType("System.Int64"))

				ElseIf dd.Field(i).Type = FieldType.DOUBLE_FIELD Then

					tabsel.Columns.Add(dd.Field(i).Name, Type.GetType("System.Double"))

				Else

					tabsel.Columns.Add(dd.Field(i).Name, Type.GetType("System.String"))

				End If

			Next

			For i As Integer = 0 To dd.NumShapes - 1

				newrow = tabsel.NewRow()

				For j As Integer = 0 To dd.NumFields - 1

					newrow(j) = dd.CellValue(j, i)

				Next

				tabsel.Rows.Add(newrow)

			Next

			selectedTable1.DataGridView1.DataSource = tabsel

			selectedTable1.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue

			selectedTable1.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White

			selectedTable1.DataGridView1.DefaultCellStyle.BackColor = Color.White

			selectedTable1.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

			selectedTable1.ToolStripButton2.Checked = False

			selectedTable1.ToolStripButton3.Checked = True

			selectedTable1.ToolStripButton2.Enabled = True

			selectedTable1.ToolStripButton3.Enabled = True

			' These button states and table_vuesel are set again in Err1.
			table_vuesel = False

			selectedTable1.DataGridView1.ClearSelection()

			' With no shapes array, the status line is written and the sub returns at once. This
			' skips row marking, scrolling and the Err1 block.
			If shapes Is Nothing = True Then

				If LN = "FR" Then

					selectedTable1.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"

				Else

					selectedTable1.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out ouf " & selshapefile.NumShapes.ToString & " selected"

				End If

				Exit Sub

			End If

			' Rows are marked only when the window is visible and its key equals cletabsel. Each
			' entry in shapes is a shape index and is used directly as a row index.
			If selshapefile.NumShapes > 0 And selectedTable1.Visible = True Then

				If cletab = cletabsel Then

					For i As Integer = 0 To shapes.Length - 1

						pp = shapes(i)

						If selshapefile.ShapeSelected(pp) = True Then

							selectedTable1.DataGridView1.Rows(pp).Selected = True

						End If

					Next

				End If

			End If

			' Same rowsel rule as above; an invalid index jumps to Err1 before the status line is
			' written.
			selectedTable1.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

			If LN = "FR" Then

				selectedTable1.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " sur " & selshapefile.NumShapes.ToString & " sélectionné(s)"

			Else

				selectedTable1.ToolStripStatusLabel1.Text = selshapefile.NumSelected.ToString & " out of " & selshapefile.NumShapes.ToString & " selected"

			End If

			selectedTable1.DataGridView1.Update()

			selectedTable1.Update()

		End If

' Reapplies the blue-on-white selection style and the button check states to all three tables, and
' resets table_vuesel. This runs both after success and on error.
Err1:

		selectedTable1.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue

		selectedTable1.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White

		selectedTable1.DataGridView1.DefaultCellStyle.BackColor = Color.White

		selectedTable1.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

		selectedTable2.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue

		selectedTable2.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White

		selectedTable2.DataGridView1.DefaultCellStyle.BackColor = Color.White

		selectedTable2.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

		selectedTable3.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue

		selectedTable3.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White

		selectedTable3.DataGridView1.DefaultCellStyle.BackColor = Color.White

		selectedTable3.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

		selectedTable1.ToolStripButton2.Checked = False

		selectedTable1.ToolStripButton3.Checked = True

		selectedTable2.ToolStripButton2.Checked = False

		selectedTable2.ToolStripButton3.Checked = True

		selectedTable3.ToolStripButton2.Checked = False

		selectedTable3.ToolStripButton3.Checked = True

		table_vuesel = False

	End Sub

	''' <summary>
	''' Fills the Identifier window for the current selection. ListBox1 always gets the ComboBox1
	''' field for every index in shapes. The selected tab decides whether ListBox2 gets the first
	''' shape's attributes, ListBox3 its geometry, or the map shows the image whose file name equals
	''' the shape's image code.
	''' </summary>
	Sub maj_ident()

		Dim zz As Integer

		' NumSelected is converted to Boolean, so any non-zero count takes this branch.
		If selshapefile.NumSelected Then

			If LN = "FR" Then

				Identifier.Text = "Identifier la sélection de " & selnom

			Else

				Identifier.Text = "Identify the selection of " & selnom

			End If

			Dim index As Integer = Identifier.ComboBox1.SelectedIndex

			' -1 means no field is picked in ComboBox1, so field 0 is used.
			If index = -1 Then index = 0

			Identifier.ListBox1.Items.Clear()

			Identifier.ListBox2.Items.Clear()

			Identifier.ListBox3.Items.Clear()

			Identifier.AxMap1.RemoveAllLayers()

			Dim j As String

			' j holds the shape index as a String. After the loop it keeps the last index in
			' shapes, which the image code lookup below reads.
			For i As Integer = 0 To shapes.Length - 1

				j = shapes(i)
				Dim temp As String = selshapefile.CellValue(index, j)
				Identifier.ListBox1.Items.Add(temp)

			Next

			Identifier.ListBox1.Update()

			' gestion des images du shapefile Numérisation

			For i As Integer = 0 To selshapefile.NumFields - 1

				' On Error Resume Next stays in force for the rest of the sub. From here a failing
				' statement, such as parsing an empty j or a missing coordinate, is skipped and
				' execution goes on with the next one.
				On Error Resume Next

				Dim Niz As String = selshapefile.Field(i).Name

				' Either field name holds the image code. If both exist the later field wins, and
				' with neither, zz stays 0.
				If Niz = "CodeImage" Or Niz = "ImageCode" Then

					zz = selshapefile.CellValue(i, Integer.Parse(j))

				End If

			Next

			If Identifier.TabControl1.SelectedIndex = 0 Then

				For i As Integer = 0 To selshapefile.NumFields - 1

					' Only the first selected shape is described, even when several are selected.
					Dim poi As String = shapes(0)

					On Error Resume Next

					Dim temp As String = selshapefile.CellValue(i, poi)

					Dim niz As String = selshapefile.Field(i).Name

					temp = niz & " : " & temp

					Identifier.ListBox2.Items.Add(temp)

				Next

			End If

			If Identifier.TabControl1.SelectedIndex = 1 Then

				If [myClass] = "Point" Then

					On Error Resume Next

					Dim x, y As Double

					Dim myshape As String = shapes(0)
					' The serialized shape text loses its first two characters and is split on
					' "|". The first two parts are parsed as X and Y using the current culture's
					' number format.
					Dim str As String = selshapefile.Shape(myshape).SerializeToString
					str = Microsoft.VisualBasic.Right(str, Len(str) - 2)
					Dim arr() As String = Split(str, "|")
					x = Double.Parse(arr(0))
					y = Double.Parse(arr(1))

					Dim temp As String = "X : " & x
					Identifier.ListBox3.Items.Add(temp)
					temp = "Y : " & y
					Identifier.ListBox3.Items.Add(temp)

				End If

				If [myClass] = "Line" Then

					Dim shp As New MapWinGIS.Shape

					Dim poi As String = shapes(0)
					shp = selshapefile.Shape(poi)

					If LN = "FR" Then

						Identifier.ListBox3.Items.Add("Longueur : " & shp.Length)

					Else

						Identifier.ListBox3.Items.Add("Length : " & shp.Length)

					End If

					Identifier.ListBox3.Items.Add("----------------")

					If LN = "FR" Then

						Identifier.ListBox3.Items.Add("Coordonnées des points ")

					Else

						Identifier.ListBox3.Items.Add("Coordinates of points ")

					End If

					Identifier.ListBox3.Items.Add("----------------")

					' Each vertex adds three lines: its index, its X and its Y.
					For i As Integer = 0 To shp.numPoints - 1

						Dim p As MapWinGIS.Point = shp.Point(i)

						Identifier.ListBox3.Items.Add("Point " & i)

						Identifier.ListBox3.Items.Add("X : " & p.x)

						Identifier.ListBox3.Items.Add("Y : " & p.y)

					Next

				End If

				If [myClass] = "Polygon" Then

					Dim shp As New MapWinGIS.Shape

					Dim poi As String = shapes(0)
					shp = selshapefile.Shape(poi)

					If LN = "FR" Then

						Identifier.ListBox3.Items.Add("Périmètre : " & shp.Perimeter)

						Identifier.ListBox3.Items.Add("Surface : " & shp.Area)

					Else

						Identifier.ListBox3.Items.Add("Perimeter: " & shp.Perimeter)

						Identifier.ListBox3.Items.Add("Area: " & shp.Area)

					End If


					Identifier.ListBox3.Items.Add("----------------")

					If LN = "FR" Then

						Identifier.ListBox3.Items.Add("Coordonnées des points ")

					Else

						Identifier.ListBox3.Items.Add("Point coordinates ")

					End If

					Identifier.ListBox3.Items.Add("----------------")

					' Vertices are listed as for lines, after the perimeter and area.
					For i As Integer = 0 To shp.numPoints - 1

						Dim p As MapWinGIS.Point = shp.Point(i)

						Identifier.ListBox3.Items.Add("Point " & i)

						Identifier.ListBox3.Items.Add("X : " & p.x)

						Identifier.ListBox3.Items.Add("Y : " & p.y)

					Next

				End If

			End If

			Identifier.ListBox2.Update()

			' charge l'image du shapefile Numérisation

			If Identifier.TabControl1.SelectedIndex = 2 Then

				' Every file in PathNUM is checked. For example, "C:\num\12.tif" becomes "12.tif",
				' then "12" once the last four characters are dropped, and it matches when zz is
				' 12.
				Dim fileArray As String() = System.IO.Directory.GetFiles(PathNUM)

				For Each fileName As String In fileArray

					' InStrRev gives the 1-based position of the last separator after forward
					' slashes become backslashes, or 0 when there is none, in which case the whole
					' name is kept.
					Dim ii As Integer = InStrRev(fileName.Replace("/", "\"), "\")

					Dim numi As String = Microsoft.VisualBasic.Right(fileName, Len(fileName) - ii)

					numi = Microsoft.VisualBasic.Left(numi, Len(numi) - 4)

					Dim numv As Integer = 0

					If Integer.TryParse(numi, numv) AndAlso numv = zz Then

						' Layers are cleared before each match, so if several files match, the
						' last one listed stays on the map.
						Identifier.AxMap1.RemoveAllLayers()

						Identifier.AxMap1.Refresh()

						Identifier.AxMap1.Update()

                        Dim ext As New MapWinGIS.Image
                        ext.Open(fileName, , False)
                        Identifier.AxMap1.AddLayer(ext, True)


                        Identifier.AxMap1.ZoomToLayer(0)

					End If

				Next

			End If

		Else

			' With nothing selected, the three lists and the map are emptied.
			Dim index As Integer = Identifier.ComboBox1.SelectedIndex

			Identifier.ListBox1.Items.Clear()

			Identifier.ListBox2.Items.Clear()

			Identifier.ListBox3.Items.Clear()

			Identifier.AxMap1.RemoveAllLayers()

		End If

	End Sub

	''' <summary>
	''' On a little-endian machine BitConverter puts the least significant byte first, so
	''' &amp;HFF102030 gives alpha 255, red 16, green 32 and blue 48. The ByRef argument is only
	''' read, never changed.
	''' </summary>
	Public Function IntegerToColor(ByRef RGB As Integer) As System.Drawing.Color

		'Create a byte array of simple 4 bytes
		Dim colorBytes As Byte() = BitConverter.GetBytes(RGB)
		Dim alpha As Byte = colorBytes(3)
		Dim red As Byte = colorBytes(2)
		Dim green As Byte = colorBytes(1)
		Dim blue As Byte = colorBytes(0)

		'Create a color using FromARGB
		Return Color.FromArgb(alpha, red, green, blue)

	End Function

End Module
