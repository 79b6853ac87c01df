Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

''' <summary>
''' The tests' way into the program: its start-up once, and one thread that owns every form, where
''' a timer answers message boxes and acts on screens while they are shown modally.
''' </summary>
Friend Module Screens

    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread
    Private Loaded As Boolean

    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly Steps As New List(Of KeyValuePair(Of Type, Action(Of Form)))

    ''' <summary>
    ''' Runs action on the forms' thread, with the program's data loaded as Main loads them.
    ''' </summary>
    Public Sub Run(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        If UiThread Is Nothing Then
            UiThread = New Thread(AddressOf Pump) With {.IsBackground = True}
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Work.Add(Sub()
                     Try
                         If Not Loaded Then
                             ChDir(AppDomain.CurrentDomain.BaseDirectory)
                             LoadProgramData()
                             Loaded = True
                         End If
                         action()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>The next message boxes are answered with these results, in order; then OK.</summary>
    Public Sub Answer(ParamArray results() As DialogResult)
        For Each r In results
            Answers.Enqueue(r)
        Next
    End Sub

    ''' <summary>When a form of type T is shown, action runs on it once.</summary>
    Public Sub OnShown(Of T As Form)(ByVal action As Action(Of T))
        Steps.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) action(CType(f, T))))
    End Sub

    Private ReadOnly ShownRaised As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Sub Pump()
        Dim tick As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tick.Tick, AddressOf Watch
        tick.Start()
        For Each a In Work.GetConsumingEnumerable()
            a()
        Next
    End Sub

    Private Sub Watch(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                Exit For
            End If
            ' A form counts as shown once its Load has run to the end: a Load that calls DoEvents
            ' is already Visible (Mono's Form.shown_raised is set after Shown).
            If ShownRaised IsNot Nothing AndAlso Not CBool(ShownRaised.GetValue(f)) Then Continue For
            Dim s = Steps.FirstOrDefault(Function(p) p.Key Is f.GetType())
            If s.Key IsNot Nothing Then
                Steps.Remove(s)
                ' Queued, so this tick ends first: Mono ticks a timer again only after its handler
                ' has returned, and the action may open message boxes of its own.
                f.BeginInvoke(New Action(Sub() s.Value.Invoke(f)))
                Exit For
            End If
        Next
    End Sub

End Module
