Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once, the way the executable does (its entry point on its own thread),
''' runs each test's steps on that thread, where the program's forms live, and answers the
''' program's modal boxes as a user pressing Enter would (or with the answer a test queues).
''' </summary>
Public Module Ui
    Private started As Boolean
    ''' <summary>The first window: its type, whether it was shown and its selected tab.</summary>
    Public FirstWindow As String
    ''' <summary>Text of every message box the program showed.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers for the next message boxes (Yes, No, Cancel…); Enter when empty.</summary>
    Public ReadOnly Replies As New Queue(Of DialogResult)
    ''' <summary>Names typed into the next file dialogs before Enter (for dialogs the program makes itself); the dialog's own name when empty.</summary>
    Public ReadOnly FileNames As New Queue(Of String)

    Public Function StartForm() As Form
        If Not started Then
            started = True
            Dim t As New Thread(Sub() GetType(MapMorphy.Démarrage).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}))
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
            Dim w As New Thread(AddressOf Answer)
            w.IsBackground = True
            w.Start()
        End If
        For n As Integer = 1 To 300
            Dim f As Form = FindForm(GetType(MapMorphy.Démarrage))
            If f IsNot Nothing AndAlso f.IsHandleCreated Then
                If FirstWindow Is Nothing Then FirstWindow = CStr(f.Invoke(Function() f.GetType().Name & " " & f.Visible & " " & CType(f, MapMorphy.Démarrage).TabControl1.SelectedIndex))
                Return f
            End If
            Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Private Function FindForm(t As Type) As Form
        Try
            Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) t.IsInstanceOfType(x))
        Catch
            Return Nothing
        End Try
    End Function

    Private Sub Answer()
        Dim boxType As Type = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
        Do
            Thread.Sleep(100)
            Dim forms As Form() = Nothing
            Try
                forms = Application.OpenForms.Cast(Of Form).ToArray()
            Catch
                Continue Do
            End Try
            For Each d As Form In forms
                If Not d.Modal OrElse Not d.Visible OrElse d.AcceptButton Is Nothing Then Continue For
                Dim b As IButtonControl = d.AcceptButton
                If boxType.IsInstanceOfType(d) Then
                    SyncLock Messages
                        Messages.Add(CStr(boxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d)))
                        If Replies.Count > 0 Then
                            Dim r As DialogResult = Replies.Dequeue()
                            Dim bs As Button() = CType(boxType.GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Button())
                            b = If(bs.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.Text = r.ToString()), bs.First(Function(x) x IsNot Nothing AndAlso x.DialogResult = r))
                        End If
                    End SyncLock
                End If
                Dim owner As Object = d.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(d)
                If TypeOf owner Is FileDialog AndAlso FileNames.Count > 0 Then
                    Dim box As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), ComboBox)
                    Dim name As String = FileNames.Dequeue()
                    d.Invoke(Sub() box.Text = name)
                End If
                Try
                    d.Invoke(Sub() b.PerformClick())
                Catch
                End Try
            Next
        Loop
    End Sub

    ''' <summary>Runs a step on the program's thread and returns its result.</summary>
    Public Function Run(Of T)(f As Func(Of T)) As T
        Dim m As Form = StartForm()
        Dim r As IAsyncResult = m.BeginInvoke(f)
        If Not r.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("The program did not answer within 3 minutes.")
        Return DirectCast(m.EndInvoke(r), T)
    End Function

    ''' <summary>Runs a step on the program's thread.</summary>
    Public Sub Run(a As Action)
        Run(Function()
                a()
                Return True
            End Function)
    End Sub

    ''' <summary>The message boxes shown since the last call.</summary>
    Public Function TakeMessages() As List(Of String)
        SyncLock Messages
            Dim l As New List(Of String)(Messages)
            Messages.Clear()
            Return l
        End SyncLock
    End Function
End Module
