Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the tests' window work on one thread, as the program runs it (My.Forms keeps one default
''' frmMain per thread), and answers the modal dialogs and message boxes the program opens.
''' </summary>
Public Module Ui

    Private ReadOnly Jobs As New BlockingCollection(Of Action)
    Private ReadOnly Answers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly Answered As New HashSet(Of Form)
    Private _thread As Thread
    Private _timer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Texts of the message boxes shown since the last Run began; each one is closed at once.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' Runs the work on the UI thread and waits for it; a failure inside is thrown here.
    ''' </summary>
    Public Sub Run(ByVal work As Action)
        SyncLock Jobs
            If _thread Is Nothing Then
                _thread = New Thread(AddressOf RunJobs)
                _thread.SetApartmentState(ApartmentState.STA)
                _thread.IsBackground = True
                _thread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Jobs.Add(Sub()
                         Try
                             Messages.Clear()
                             work()
                             Application.DoEvents()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             If AuditViewer.My.Forms.m_frmMain IsNot Nothing Then CloseMain()
                             Answers.Clear()
                             done.Set()
                         End Try
                     End Sub)
            If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("UI work did not finish")
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' The next dialog of type T that opens is handed to answer, which must close it.
    ''' </summary>
    Public Sub Answer(Of T As Form)(ByVal answer As Action(Of T))
        Answers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) answer(CType(f, T))))
    End Sub

    ''' <summary>
    ''' The next font, print or page setup dialog that opens (Mono shows them in a DialogForm).
    ''' </summary>
    Public Sub AnswerCommonDialog(ByVal answer As Action(Of Form))
        Answers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic), answer))
    End Sub

    ''' <summary>
    ''' The next open or save dialog gets the file name typed and is confirmed.
    ''' </summary>
    Public Sub AnswerFileDialog(ByVal dialog As FileDialog, ByVal fileName As String)
        AnswerCommonDialog(Sub(f)
                               CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = fileName
                               CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                           End Sub)
    End Sub

    ''' <summary>
    ''' The main window as the program makes it: the default instance of frmMain, shown.
    ''' </summary>
    Public Function StartMain() As frmMain
        Dim main As frmMain = AuditViewer.My.Forms.frmMain
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>
    ''' A click on a toolbar button, which the toolbar reports as ItemClicked.
    ''' </summary>
    Public Sub Click(ByVal item As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item.Owner, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    Public Sub CloseMain()
        AuditViewer.My.Forms.frmMain.Close()
        AuditViewer.My.Forms.frmMain = Nothing
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Lets the window handle its pending messages until the condition holds or five seconds pass.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Private Sub RunJobs()
        _timer = New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler _timer.Tick, AddressOf AnswerOpenDialogs
        _timer.Start()
        For Each job As Action In Jobs.GetConsumingEnumerable()
            job()
        Next
    End Sub

    Private Sub AnswerOpenDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Answered.Contains(f) Then Continue For
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                Answered.Add(f)
                Messages.Add(CStr(text.GetValue(f)))
                Console.WriteLine("Message box: " & f.Text & ": " & CStr(text.GetValue(f)))


                f.Close()
                Continue For
            End If
            Dim i As Integer = Answers.FindIndex(Function(a) a.Key.IsInstanceOfType(f))
            If i >= 0 Then
                Answered.Add(f)
                ' A common dialog shows the same form each time: once hidden it may be answered again.
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then Answered.Remove(f)
                Dim answer As Action(Of Form) = Answers(i).Value
                Answers.RemoveAt(i)
                ' Posted, so that the dialogs the answer itself opens are answered too.
                f.BeginInvoke(answer, f)
            End If
        Next
    End Sub

End Module
