Imports MapWinGIS
Partial Public Class ACP
    Inherits Form
    'interpolation des vecteurs propres à partir de l'APC faite sur les contours sous rep polaire
    'interpolation à partir des coordonnées
    Public Function interpol(ByRef coefa As Double(), coefb As Double(), ByRef ref As Double(,), ByRef Matrice As Double(,), ByRef maxpoint As Long, ByRef li As Long, ByRef col As Long, individu As String) As Double(,)
        Dim j As Long, k As Long, l As Long
        Dim x0 As Double, y0 As Double
        Dim x1 As Double, y1 As Double
        Dim D1 As Double, D2 As Double, DH As Double

        ReDim retourmat(col, li)
        For j = 0 To li - 1 'pts de contour
            ' individu must parse as a number, or Double.Parse throws.
            retourmat(0, j) = Double.Parse(individu)
            retourmat(1, j) = Matrice(1, j)
            retourmat(2, j) = Matrice(2, j)
            ' Row 2 holds the point count; each point uses an x and y row from row 3.
            For k = 3 To 2 + Matrice(2, j) * 2 'pour chacun des individus
                x0 = Matrice(k, j) 'point étudié
                y0 = Matrice(k + 1, j)
                D1 = 0
                D2 = 0
                For l = 0 To maxpoint - 1 'calcul des poids
                    x1 = x0 - ref(0, l)
                    y1 = y0 - ref(1, l)
                    ' Offsets 3 and 4 give 5; with coefa 0.2 that adds 1 to x.
                    DH = (x1 * x1 + y1 * y1) ^ 0.5
                    D1 = D1 + DH * coefa(l)
                    D2 = D2 + DH * coefb(l)
                Next
                retourmat(k, j) = x0 + D1 'coordonnées approchantes
                retourmat(k + 1, j) = y0 + D2
                ' With Next, this extra increment steps k by two, over the x then y rows.
                k = k + 1
            Next
            interpol = retourmat
        Next
    End Function
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
    End Sub
End Class
