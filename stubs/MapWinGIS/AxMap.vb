Namespace MapWinGIS
    Public Class Map
    End Class
End Namespace
Namespace AxMapWinGIS
    Public Delegate Sub _DMapEvents_MouseDownEventHandler(sender As Object, e As _DMapEvents_MouseDownEvent)
    Public Delegate Sub _DMapEvents_MouseMoveEventHandler(sender As Object, e As _DMapEvents_MouseMoveEvent)
    Public Delegate Sub _DMapEvents_MouseUpEventHandler(sender As Object, e As _DMapEvents_MouseUpEvent)
    Public Delegate Sub _DMapEvents_MapStateEventHandler(sender As Object, e As _DMapEvents_MapStateEvent)
    Public Delegate Sub _DMapEvents_SelectBoxFinalEventHandler(sender As Object, e As _DMapEvents_SelectBoxFinalEvent)
    Public Class AxMap
        Inherits System.Windows.Forms.UserControl
        Public Event MouseDownEvent As _DMapEvents_MouseDownEventHandler
        Public Event MouseMoveEvent As _DMapEvents_MouseMoveEventHandler
        Public Event MouseUpEvent As _DMapEvents_MouseUpEventHandler
        Public Event MapStateEvent As _DMapEvents_MapStateEventHandler
        Public Event SelectBoxFinal As _DMapEvents_SelectBoxFinalEventHandler
        Public Event ExtentsChanged As EventHandler
        Public Event DblClick As EventHandler
    End Class
    Public Class _DMapEvents_MouseDownEvent
    End Class
    Public Class _DMapEvents_MouseMoveEvent
    End Class
    Public Class _DMapEvents_MouseUpEvent
    End Class
    Public Class _DMapEvents_MapStateEvent
    End Class
    Public Class _DMapEvents_SelectBoxFinalEvent
    End Class
End Namespace
