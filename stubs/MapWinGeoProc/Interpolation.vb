Namespace MapWinGeoProc
    Public Class Interpolation
    End Class
End Namespace
Namespace MapWindow.Interfaces
    Public Interface IMapWin
    End Interface
    Public Class ToolbarButton
    End Class
End Namespace
