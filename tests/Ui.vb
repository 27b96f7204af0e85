Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once, the way the executable does (its entry point on its own thread),
''' and runs each test's steps on that thread, where the program's forms live.
''' </summary>
Public Module Ui
    Private started As Boolean

    Public Function StartForm() As Form
        If Not started Then
            started = True
            Dim t As New Thread(Sub() GetType(MapMorphy.Démarrage).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}))
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
        End If
        For n As Integer = 1 To 300
            Dim f As Form = Nothing
            Try
                f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) TypeOf x Is MapMorphy.Démarrage)
            Catch
            End Try
            If f IsNot Nothing AndAlso f.IsHandleCreated Then Return f
            Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    ''' <summary>Runs a step on the program's thread and returns its result.</summary>
    Public Function Run(Of T)(f As Func(Of T)) As T
        Return DirectCast(StartForm().Invoke(f), T)
    End Function
End Module
