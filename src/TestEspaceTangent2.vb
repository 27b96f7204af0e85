' Moves each 2D point stored in a row of Matrice by adding, per axis, the sum of its straight-line
' distances to the ref points weighted by coefa or coefb, and returns the moved points in a new
' matrix laid out like the input.
Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripComboBox2 As ToolStripComboBox
    Friend WithEvents ExporterLesLiaisonsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ExporterLesIllustrationsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ExporterUneHardCopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator

    Public Function interpol(ByRef coefa As Double(), coefb As Double(), ByRef ref As Double(,), ByRef Matrice As Double(,), ByRef maxpoint As Long, ByRef li As Long, ByRef col As Long, ByVal individu As String) As Double(,)
        Dim ix, iy, vx, vy As Double
        Dim vxb, vyb As Double
        Dim dist, ecartx, ecartyb As Double

        ' Columns 0 and 1 of the result are never written and stay zero, so col must be at least 2
        ' plus twice the largest point count.
        retourmat = New Double(col, li) {}

        For i = 0 To li - 1
            retourmat(2, i) = Matrice(2, i)

            ' Column 2 holds the row's point count n, which must parse as a whole number, and its
            ' x,y pairs sit in columns 3 to 2+2n.
            For j = 3 To 2 + Long.Parse(Matrice(2, i)) * 2 Step 2

                vx = Matrice(j, i)
                vy = Matrice(j + 1, i)
                vxb = 0
                vyb = 0
                For k = 0 To maxpoint - 1
                    ecartx = vx - ref(0, k)
                    ecartyb = vy - ref(1, k)
                    dist = Math.Pow(ecartx * ecartx + ecartyb * ecartyb, 0.5)
                    vxb = vxb + dist * coefa(k)
                    vyb = vyb + dist * coefb(k)
                Next
                ' Example: point (1,1), ref points (0,1) and (1,4), coefa (0.5,0.1) give distances
                ' 1 and 3, so ix = 1+0.5+0.3 = 1.8.
                ix = vx + vxb
                iy = vy + vyb

                retourmat(j, i) = ix
                retourmat(j + 1, i) = iy

            Next

            interpol = retourmat
        Next

    End Function

End Class
