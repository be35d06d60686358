Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading
Imports WinTimer = System.Windows.Forms.Timer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's windows on one UI thread, as its start does, and answers its dialogs:
''' message boxes are kept in Messages and closed with OK; an InputBox or a file dialog takes the
''' next text of Answers. Standard output is kept in Output, and Say types a phrase for the speech
''' stand-in.
''' </summary>
Public Module Ui
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of String)
    Private ReadOnly phrases As New BlockingCollection(Of String)
    Private ReadOnly kept As New Text.StringBuilder
    Private invoker As Control
    Private waiting As Form
    Private ticks As Integer

    Private Class PhraseReader
        Inherits TextReader
        Public Overrides Function ReadLine() As String
            Return phrases.Take()
        End Function
    End Class

    Private Class Tee
        Inherits TextWriter
        Private ReadOnly console As TextWriter
        Public Sub New(ByVal console As TextWriter)
            Me.console = console
        End Sub
        Public Overrides ReadOnly Property Encoding As Text.Encoding
            Get
                Return console.Encoding
            End Get
        End Property
        Public Overrides Sub Write(ByVal value As Char)
            SyncLock kept
                kept.Append(value)
            End SyncLock
            console.Write(value)
        End Sub
    End Class

    Public ReadOnly Property Output As String
        Get
            SyncLock kept
                Return kept.ToString()
            End SyncLock
        End Get
    End Property

    Public Sub Say(ByVal phrase As String)
        phrases.Add(phrase)
    End Sub

    ''' <summary>
    ''' Runs action on the UI thread and waits for it; its exception is thrown here.
    ''' </summary>
    Public Sub Run(ByVal action As Action)
        If invoker Is Nothing Then StartThread()
        Dim failure As Exception = Nothing
        invoker.Invoke(New MethodInvoker(Sub()
                                             Try
                                                 action()
                                             Catch ex As Exception
                                                 failure = ex
                                             End Try
                                         End Sub))
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Waits while the UI thread runs timers and posted events.
    ''' </summary>
    Public Sub Wait(ByVal milliseconds As Integer)
        Thread.Sleep(milliseconds)
        Run(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' Starts the program as its start does, in a new working folder (no "-" in its path, which
    ''' nuralb10 needs), and returns that folder.
    ''' </summary>
    Public Function Start(Optional ByVal folder As String = Nothing) As String
        If folder Is Nothing Then folder = NewFolder()
        Run(Sub()
                If ftt IsNot Nothing Then ftt.Close()
                ChDir(folder)
                Dim main As New Form4
                main.Show()
            End Sub)
        Messages.Clear()
        Answers.Clear()
        Return folder
    End Function

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wa1t" & Guid.NewGuid().ToString("N").Substring(0, 10))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Clicks the main window's menu item with this caption.
    ''' </summary>
    Public Sub Menu(ByVal caption As String)
        Run(Sub()
                For Each top As ToolStripMenuItem In ftt.MenuStrip1.Items
                    For Each item As ToolStripItem In top.DropDownItems
                        If item.Text = caption Then item.PerformClick() : Return
                    Next
                Next
                Throw New ArgumentException("no menu item " & caption)
            End Sub)
    End Sub

    Public Function Control(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    Private Sub StartThread()
        Console.SetIn(New PhraseReader)
        Console.SetOut(TextWriter.Synchronized(New Tee(Console.Out)))
        Dim ready As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 invoker = New Control
                                 Dim handle As IntPtr = invoker.Handle
                                 Dim timer As New WinTimer With {.Interval = 50}
                                 AddHandler timer.Tick, AddressOf AnswerDialogs
                                 timer.Start()
                                 ready.Set()
                                 Application.Run()
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Modal OrElse f.AcceptButton Is Nothing Then Continue For
            ' A dialog that is not shown yet ignores the click, so it is answered on its third tick.
            If f IsNot waiting Then waiting = f : ticks = 0
            ticks += 1
            If ticks < 3 Then Return
            waiting = Nothing
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            Else
                Dim box As Control = Find(f)
                If box IsNot Nothing Then box.Text = If(Answers.Count > 0, Answers.Dequeue(), "")
            End If
            f.AcceptButton.PerformClick()
            Return
        Next
    End Sub

    ' The InputBox's text box or the file dialog's file name box.
    Private Function Find(ByVal parent As Control) As Control
        For Each c As Control In parent.Controls
            If TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown) Then Return c
            Dim inner As Control = Find(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a step that ends the program (End) in a process of its own (Main below), and returns
    ''' what that process printed.
    ''' </summary>
    Public Function Child(ByVal steps As String, ByVal folder As String) As String
        Dim info As New ProcessStartInfo("mono", """" & GetType(Ui).Assembly.Location & """ " & steps & " " & folder) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Return text
        End Using
    End Function

    Function Main(ByVal args As String()) As Integer
        Start(args(1))
        ' Form3r2's 設定 with changed fields ends the program.
        Menu("USB-IO設定")
        Run(Sub()
                Dim f As Form3r2 = OpenForm(Of Form3r2)()
                f.txtADCount.Text = "3"
                f.txtPort1.Text = "00000101"
                f.chkPwm.Checked = True
                f.btnSetting.PerformClick()
            End Sub)
        Return 1
    End Function
End Module
