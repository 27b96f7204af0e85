' Part of the main form: sets the zoom-out cursor on all three map controls, and decides on
' closing whether to exit with a notice or hand off to a quit dialog, depending on the quittb and
' quitta flags.
Imports Accord.Math
Imports Accord.Statistics
Imports Accord.Statistics.Analysis
Imports Accord.Statistics.Visualizations
Imports Accord.MachineLearning.VectorMachines
Imports Accord.Math.Comparers
Imports Accord.Statistics.Models.Regression.Linear
Imports Accord.Statistics.Analysis.ROCCurve
Imports MapWinGIS.ShpfileType
Imports MapWinGIS
Partial Public Class Principal
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs)
        ' All three maps get the same cursor mode, so zooming behaves alike in each view.
        AxMap1.CursorMode = tkCursorMode.cmZoomOut
        AxMap2.CursorMode = tkCursorMode.cmZoomOut
        AxMap3.CursorMode = tkCursorMode.cmZoomOut
    End Sub

    Private Sub Principal_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' While quittb is False, closing proceeds after Chargement is closed and a notice is
        ' shown, in French when LN is "FR", otherwise in English.
        If quittb = False Then
            Chargement.Close()
            If LN = "FR" Then
                MsgBox("Traitements des données incomplet. Le logiciel va quitter.", vbInformation)
            Else
                MsgBox("Incomplete data processing. The software will exit.", vbInformation)
            End If
        ElseIf quitta = False Then
            Form_Quitter.Show()
            ' Cancelling keeps this form open while Form_Quitter is shown.
            e.Cancel = True
        End If
    End Sub

End Class
