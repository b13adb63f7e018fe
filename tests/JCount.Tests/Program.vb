Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts JCount as its users do (My.Application on a thread of its own, with its message loop) and
''' drives its main window from the tests through Invoke.
''' </summary>
Friend Module Program
    Private ReadOnly started As MainForm = Start()

    Private Function Start() As MainForm
        Dim app As New Thread(Sub() JCount.My.MyProject.Application.Run(New String() {}))
        app.SetApartmentState(ApartmentState.STA)
        app.IsBackground = True
        app.Start()
        Do While JCount.My.MyProject.Application.OpenForms.Count = 0
            Thread.Sleep(50)
        Loop
        Return DirectCast(JCount.My.MyProject.Application.OpenForms(0), MainForm)
    End Function

    Public ReadOnly Property Form As MainForm
        Get
            Return started
        End Get
    End Property

    Public Function OnForm(Of T)(ByVal f As Func(Of T)) As T
        Return DirectCast(Form.Invoke(f), T)
    End Function

    Public Sub OnForm(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    ''' <summary>Raises a control's event the way Windows Forms does, through its protected On… method.</summary>
    Public Sub Raise(ByVal target As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod("On" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, New Type() {e.GetType()}, Nothing).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>Drops the paths on the main window and waits for the count to end.</summary>
    Public Sub Drop(ByVal ParamArray paths() As String)
        OnForm(Sub() Raise(Form, "DragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)))
        WaitIdle()
    End Sub

    Public Sub WaitIdle()
        Do While OnForm(Function() Form.BackgroundWorker1.IsBusy)
            Thread.Sleep(20)
        Loop
        OnForm(Sub() Application.DoEvents())
    End Sub

    Public Function Data(ByVal name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function
End Module
