Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

' The screens are one program's: tests that show them take turns.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' way into the program: its start-up once, and one thread that owns every form, where
''' a timer answers message boxes and acts on screens while they are shown modally.
''' </summary>
Friend Module Screens

    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread
    Private Loaded As Boolean
    Private StepFailure As Exception

    ''' <summary>The default instances, read on the forms' thread (My.Forms is per thread).</summary>
    Public ReadOnly Property Forms As Global.PELNEDOR.My.MyProject.MyForms
        Get
            Return Global.PELNEDOR.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly Steps As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly FileNames As New Queue(Of String)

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
                             PROG_USER = "GARREREL"             'as the main window's Load sets them
                             ShownProgramVersion = "V197"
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
        If failure Is Nothing Then failure = StepFailure
        StepFailure = Nothing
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

    ''' <summary>The next file dialogs are answered with these file names, in order; then cancelled.</summary>
    Public Sub AnswerFile(ParamArray names() As String)
        For Each n In names
            FileNames.Enqueue(n)
        Next
    End Sub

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
            Dim owner = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
            If owner IsNot Nothing AndAlso TypeOf owner.GetValue(f) Is FileDialog Then
                ' Mono's file dialog: its file name box and its Open/Save or Cancel button.
                Dim part = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner.GetValue(f))
                Dim button = part("cancelButton")
                If FileNames.Count > 0 Then
                    CType(part("fileNameComboBox"), ComboBox).Text = FileNames.Dequeue()
                    button = part("openSaveButton")
                End If
                f.BeginInvoke(New Action(AddressOf CType(button, Button).PerformClick))
                Exit For
            End If
            Dim s = Steps.FirstOrDefault(Function(p) p.Key Is f.GetType())
            ' Not while a form's Load lets events through (DoEvents): the form is not ready yet.
            If s.Key IsNot Nothing AndAlso Not New StackTrace().GetFrames().Any(Function(fr) fr.GetMethod().Name = "OnLoad") Then
                Steps.Remove(s)
                ' Posted, so that a dialog the action opens is watched in turn.
                f.BeginInvoke(New Action(Sub()
                                             Try
                                                 s.Value.Invoke(f)
                                             Catch ex As Exception
                                                 StepFailure = ex
                                             End Try
                                         End Sub))
                Exit For
            End If
        Next
    End Sub

End Module
