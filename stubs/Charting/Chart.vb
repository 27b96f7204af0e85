Namespace System.Windows.Forms.DataVisualization.Charting
    Public Class Chart
        Inherits System.Windows.Forms.Control
    End Class
    Public Class Series
    End Class
End Namespace
