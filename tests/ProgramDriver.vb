Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Works the program's own forms as a user would: each test runs on a thread of its own, where
''' the default Form1 instance is the one that the other forms reach, and the modal dialogs that
''' the program opens are answered from a timer on that thread. Message boxes are read through
''' Mono's MessageBoxForm, so these tests run under Mono.
''' </summary>
Friend Module ProgramDriver

    <ThreadStatic()> Private threadFailure As Exception

    Sub New()
        AddHandler Application.ThreadException, Sub(sender, e) threadFailure = If(threadFailure, e.Exception)
    End Sub

    ''' <summary>The default Form1 of the calling thread, as the program starts it.</summary>
    Friend ReadOnly Property MainForm As analyzecsvde.Form1
        Get
            Return analyzecsvde.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>
    ''' Runs body on a new thread with a fresh default Form1 shown, and rethrows what failed there.
    ''' </summary>
    Friend Sub RunProgram(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim worker As New Thread(Sub()
                                     Try
                                         MainForm.Show()
                                         body()
                                         failure = threadFailure
                                     Catch ex As Exception
                                         failure = ex
                                     Finally
                                         MainForm.Close()
                                     End Try
                                 End Sub)
        worker.SetApartmentState(ApartmentState.STA)
        worker.IsBackground = True
        worker.Start()
        If Not worker.Join(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("the program did not finish")
        If failure IsNot Nothing Then Throw New Exception("failed in the program", failure)
    End Sub

    ''' <summary>
    ''' Runs action and answers the modal dialogs that open meanwhile, one step each, in order.
    ''' A step may open further dialogs, which the next steps answer. A dialog with no step left is
    ''' closed and fails the test.
    ''' </summary>
    Friend Sub WithAnswers(ByVal action As Action, ByVal ParamArray steps() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(steps)
        Dim answered As New List(Of Form)
        Dim failure As Exception = Nothing
        ' A dialog counts as answered until it is hidden; Mono shows a file dialog's form again
        ' with the DialogResult of its last use.
        Dim forget As EventHandler = Sub(sender, e) If Not DirectCast(sender, Form).Visible Then answered.Remove(DirectCast(sender, Form))
        ' Mono does not fire a timer again while its Tick runs, so each step gets a timer of its own
        ' for the dialogs that it opens.
        Dim answering As Func(Of System.Windows.Forms.Timer) = Nothing
        answering = Function()
                        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                        AddHandler timer.Tick,
                            Sub(sender, e)
                                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(
                                    Function(f) f.Visible AndAlso f.Modal AndAlso Not answered.Contains(f))
                                If dialog Is Nothing Then Return
                                answered.Add(dialog)
                                AddHandler dialog.VisibleChanged, forget
                                Try
                                    If pending.Count = 0 Then Throw New InvalidOperationException("unexpected dialog " & dialog.Text & " " & MessageText(dialog))
                                    Dim answer As Action(Of Form) = pending.Dequeue()
                                    Using answering()
                                        answer(dialog)
                                    End Using
                                Catch ex As Exception
                                    failure = If(failure, ex)
                                    dialog.Close()
                                End Try
                            End Sub
                        timer.Start()
                        Return timer
                    End Function
        Using answering()
            action()
        End Using
        If failure IsNot Nothing Then Throw New Exception("a dialog step failed", failure)
        If pending.Count > 0 Then Throw New Exception(pending.Count & " dialog(s) did not open")
    End Sub

    ''' <summary>Types the full path in a file dialog and presses Open.</summary>
    Friend Function ChooseFile(ByVal fileName As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim nameBox As ComboBox = AllControls(dialog).OfType(Of ComboBox)().First(
                       Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                   nameBox.Text = fileName
                   Press(dialog, "Open")
               End Sub
    End Function

    Friend Sub Press(ByVal form As Form, ByVal buttonText As String)
        AllControls(form).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = buttonText).PerformClick()
    End Sub

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The text of a message box, empty for any other form.</summary>
    Friend Function MessageText(ByVal dialog As Form) As String
        Dim field As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(dialog)))
    End Function

    ''' <summary>A step that keeps the message box's text in messages and closes it.</summary>
    Friend Function ReadMessage(ByVal messages As List(Of String)) As Action(Of Form)
        Return Sub(dialog)
                   messages.Add(MessageText(dialog))
                   dialog.Close()
               End Sub
    End Function

    ''' <summary>
    ''' File > Open on csvdeFile; next answers the dialog that follows, by default CheckDumpDate with
    ''' the dump date left as guessed.
    ''' </summary>
    Friend Sub OpenDump(ByVal csvdeFile As String, Optional ByVal nextAnswer As Action(Of Form) = Nothing)
        WithAnswers(AddressOf MainForm.OpenToolStripMenuItem.PerformClick, ChooseFile(csvdeFile), If(nextAnswer, Sub(d) Press(d, "OK")))
    End Sub

    Friend Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "analyzecsvde-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The lines of a report written beside csvde.txt in folder.</summary>
    Friend Function Report(ByVal folder As String, ByVal name As String) As String()
        Return File.ReadAllLines(Path.Combine(folder, "csvde_" & name & ".txt"))
    End Function
End Module
