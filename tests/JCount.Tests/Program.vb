Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts JCount as its users do (My.Application with its own message loop, on a thread of its own)
''' and drives its main window from the tests through Invoke.
''' </summary>
Friend Module Program
    Public ReadOnly Form As MainForm = Start()

    Private Function Start() As MainForm
        Dim app As New Thread(Sub() JCount.My.MyProject.Application.Run(New String() {}))
        app.SetApartmentState(ApartmentState.STA)
        app.IsBackground = True
        app.Start()
        ' Until the window has its handle, Invoke would run on the calling thread.
        Dim deadline As Date = Now.AddMinutes(1)
        Do While JCount.My.MyProject.Application.OpenForms.Count = 0 OrElse Not JCount.My.MyProject.Application.OpenForms(0).InvokeRequired
            If Now > deadline Then Throw New TimeoutException("JCount's main window did not open.")
            Thread.Sleep(50)
        Loop
        Return DirectCast(JCount.My.MyProject.Application.OpenForms(0), MainForm)
    End Function

    Public Function OnForm(Of T)(ByVal f As Func(Of T)) As T
        Return DirectCast(Form.Invoke(f), T)
    End Function

    Public Sub OnForm(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On… method.</summary>
    Public Sub Raise(ByVal target As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod("On" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
                                   Nothing, New Type() {e.GetType()}, Nothing).Invoke(target, New Object() {e})
    End Sub

    Public Sub StartDrop(ByVal ParamArray paths() As String)
        Raise(Form, "DragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>Drops the paths on the main window and waits until the count has ended.</summary>
    Public Sub Drop(ByVal ParamArray paths() As String)
        OnForm(Sub() StartDrop(paths))
        WaitIdle()
    End Sub

    ''' <summary>Waits for a window other than the main one to show, such as a dialog that a handler opened.</summary>
    Public Function Shown() As Form
        Dim deadline As Date = Now.AddSeconds(30)
        Do
            Dim f As Form = OnForm(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o IsNot Form AndAlso o.Visible))
            If f IsNot Nothing Then Return f
            If Now > deadline Then Throw New TimeoutException("No dialog showed.")
            Thread.Sleep(20)
        Loop
    End Function

    ''' <summary>A message box's text, which Mono's MessageBox keeps in a field of its form and draws.</summary>
    Public Function Message(ByVal box As Form) As String
        Return OnForm(Function() CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)))
    End Function

    Public Sub WaitIdle()
        Do While OnForm(Function() Form.BackgroundWorker1.IsBusy)
            Thread.Sleep(20)
        Loop
        OnForm(Sub() Application.DoEvents())
    End Sub

    Public Sub ClearAll()
        OnForm(Sub() Form.Button1.PerformClick())
    End Sub

    ''' <summary>The texts of a list row from the given column on, joined by spaces.</summary>
    Public Function Row(ByVal list As ListView, ByVal index As Integer, Optional ByVal first As Integer = 1, Optional ByVal count As Integer = 5) As String
        Return OnForm(Function() String.Join(" ", list.Items(index).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(first).Take(count).Select(Function(s) s.Text)))
    End Function

    ''' <summary>The totals (ListView2) in the order of the file list's columns.</summary>
    Public Function Totals() As String
        Return String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) Row(Form.ListView2, i, 1, 1)))
    End Function

    ''' <summary>A new folder with ten copies of sample.pptx: a count that runs long enough to be stopped.</summary>
    Public Function Presentations() As String
        Dim folder As String = Path.GetDirectoryName(Copy("sample.pptx", "0.pptx"))
        For i As Integer = 1 To 9
            Copy("sample.pptx", i & ".pptx", folder)
        Next
        Return folder
    End Function

    ''' <summary>A new empty folder under the temporary folder.</summary>
    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    End Function

    ''' <summary>Copies a test file into a new folder, under another name where given.</summary>
    Public Function Copy(ByVal name As String, Optional ByVal newName As String = Nothing, Optional ByVal folder As String = Nothing) As String
        If folder Is Nothing Then folder = NewFolder()
        Dim target As String = Path.Combine(folder, If(newName, name))
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name), target)
        Return target
    End Function
End Module
