''' <summary>
''' Colour-ramp picker of the graduated symbologies: sets cola, colb, colc and memodegrad.
''' </summary>
Public Class couleurs_classées

    ' In memodegrad order (1 to 12). 1 to 8 go from cola to colb; 9 to 12 have colc in the middle.
    ' 2 is the white-to-near-black ramp the symbology forms use by default.
    Private ReadOnly degrades()() As Color = {
        New Color() {Color.FromArgb(255, 255, 255), Color.FromArgb(200, 0, 0)},
        New Color() {Color.FromArgb(255, 255, 255), Color.FromArgb(5, 5, 5)},
        New Color() {Color.FromArgb(255, 255, 128), Color.FromArgb(200, 0, 0)},
        New Color() {Color.FromArgb(255, 255, 255), Color.FromArgb(0, 0, 160)},
        New Color() {Color.FromArgb(255, 255, 255), Color.FromArgb(0, 110, 0)},
        New Color() {Color.FromArgb(255, 255, 160), Color.FromArgb(0, 100, 40)},
        New Color() {Color.FromArgb(200, 230, 255), Color.FromArgb(0, 40, 130)},
        New Color() {Color.FromArgb(235, 235, 235), Color.FromArgb(100, 0, 130)},
        New Color() {Color.FromArgb(0, 140, 0), Color.FromArgb(255, 255, 0), Color.FromArgb(220, 0, 0)},
        New Color() {Color.FromArgb(0, 60, 200), Color.FromArgb(255, 255, 255), Color.FromArgb(220, 0, 0)},
        New Color() {Color.FromArgb(0, 60, 200), Color.FromArgb(255, 255, 0), Color.FromArgb(220, 0, 0)},
        New Color() {Color.FromArgb(0, 120, 0), Color.FromArgb(255, 255, 255), Color.FromArgb(130, 0, 150)}}

    ''' <summary>
    ''' Whatever the language, the dialog offers the same twelve ramps; only the captions change.
    ''' </summary>
    Private Sub couleurs_classées_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If LN = "FR" Then
            Me.Text = "Dégradés"
            Label1.Text = "Choisissez un dégradé"
            Button1.Text = "OK"
            Button2.Text = "Annuler"
        Else
            Me.Text = "Colour ramps"
            Label1.Text = "Choose a colour ramp"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
        End If
        ' Items are just the numbers 1 to 12. Each row is painted from degrades at its list index,
        ' not from its text, so the list order must follow the array order.
        For n As Integer = 1 To degrades.Length
            ListBox1.Items.Add(n)
        Next
        ' When memodegrad is 2, index 1 is selected. A value outside 1 to 12, such as 0, leaves
        ' nothing selected, so pressing OK straight away shows the choose message instead of
        ' closing.
        If memodegrad >= 1 And memodegrad <= degrades.Length Then ListBox1.SelectedIndex = memodegrad - 1
    End Sub

    Private Sub ListBox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ListBox1.DrawItem
        e.DrawBackground()
        ' A negative index has no ramp to draw, so only the background is painted.
        If e.Index < 0 Then Exit Sub
        Dim c() As Color = degrades(e.Index)
        ' The swatch is inset 4 px left and right and 3 px top and bottom. For example, a 200×20
        ' item gets a 192×14 box at (X+4, Y+3).
        Dim r As New Rectangle(e.Bounds.X + 4, e.Bounds.Y + 3, e.Bounds.Width - 8, e.Bounds.Height - 6)
        ' Angle 0 gives a left-to-right gradient from the first to the last colour, which is the
        ' whole ramp when it has two colours.
        Using br As New Drawing2D.LinearGradientBrush(r, c(0), c(c.Length - 1), 0.0F)
            ' Three-colour ramps replace the two-end blend with a ColorBlend that puts the middle
            ' colour at half width. Positions needs as many entries as Colors.
            If c.Length = 3 Then
                Dim cb As New Drawing2D.ColorBlend(3)
                cb.Colors = c
                cb.Positions = New Single() {0.0F, 0.5F, 1.0F}
                br.InterpolationColors = cb
            End If
            e.Graphics.FillRectangle(br, r)
        End Using
        e.Graphics.DrawRectangle(Pens.Gray, r)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim n As Integer = ListBox1.SelectedIndex
        If n < 0 Then
            MsgBox(If(LN = "FR", "Choisissez un dégradé", "Choose a colour ramp"))
            Exit Sub
        End If
        ' Colours as the symbology forms store them (red in the low byte).
        Dim c() As Color = degrades(n)
        ' ToWin32 packs blue, green and red as 0x00BBGGRR. For example, (0, 0, 160) becomes 160 ×
        ' 65536 = 10485760.
        cola = Convert.ToUInt32(ColorTranslator.ToWin32(c(0)))
        colb = Convert.ToUInt32(ColorTranslator.ToWin32(c(c.Length - 1)))
        ' Two-colour ramps set colc to 0.
        colc = If(c.Length = 3, Convert.ToUInt32(ColorTranslator.ToWin32(c(1))), 0UI)
        ' The value is stored 1-based, so the next Load selects this same row again.
        memodegrad = n + 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Cancel closes without touching cola, colb, colc or memodegrad.
        Me.Close()
    End Sub

End Class
