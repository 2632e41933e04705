Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports GemVbDemoV2.PrinoRix
Imports Xunit

''' <summary>
''' The simulator as it starts, on one thread of its own that runs every test body: formMain shown,
''' the engine and the equipment started and communication enabled on the side a test asks for;
''' the data folder (DSHGEM_ROOT) is a temp copy of stubs/data.
''' </summary>
Public Class Sim
    Implements IDisposable

    Public Shared ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String
    Public Main As formMain
    Private ReadOnly jobs As New BlockingCollection(Of Action)
    Private ReadOnly ui As Thread
    Private ReadOnly errors As New ConcurrentQueue(Of String)

    Public Sub New()
        Dim repo As String = Dir
        While Not Directory.Exists(Path.Combine(repo, "stubs", "data"))
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        End While
        Root = Path.Combine(Path.GetTempPath(), "gemvb_tests_" & Guid.NewGuid().ToString("N"))
        Copy(Path.Combine(repo, "stubs", "data"), Root)
        Environment.SetEnvironmentVariable("DSHGEM_ROOT", Root)
        Environment.CurrentDirectory = Dir

        ui = New Thread(AddressOf [Loop])
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        AddHandler Application.ThreadException, Sub(o, e) errors.Enqueue(e.Exception.ToString())
        Run(Sub()
                ' another simulator holding the start-up mutex (/tmp/DSHGEMLIB_APP_MUTEX.lock): wait for it to end
                Dim t As DateTime = DateTime.Now.AddMinutes(10)
                Do
                    ' every try starts without saved choices: a refused start saves side.txt and backup.txt unselected (-1: backup on)
                    File.Delete(Path.Combine(Dir, "side.txt"))
                    File.Delete(Path.Combine(Dir, "backup.txt"))
                    Main = New formMain()
                    If Answer(Sub() Main.Show()).Count = 0 Then Exit Do
                    Main.Close()
                    GetType(formMain).GetMethod("close_app_mutex", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, Nothing)
                    GetType(formMain).GetField("sys_err", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, 0)
                    Assert.True(DateTime.Now < t, "another instance holds /tmp/DSHGEMLIB_APP_MUTEX.lock")
                    Pump(1000)
                Loop
                Assert.True(PumpUntil(Function() Win("formLog") IsNot Nothing, 10000))
            End Sub)
    End Sub

    Private Shared Sub Copy(src As String, dst As String)
        Directory.CreateDirectory(dst)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(dst, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(src)
            Copy(d, Path.Combine(dst, Path.GetFileName(d)))
        Next
    End Sub

    Private Sub [Loop]()
        While True
            Dim a As Action = Nothing
            If jobs.TryTake(a, 10) Then a()
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>Runs body on the simulator's thread and rethrows what it or a handler it ran throws.</summary>
    Public Sub Run(body As Action)
        Dim ex As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        jobs.Add(Sub()
                     Try
                         body()
                     Catch e As Exception
                         ex = e
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.WaitOne(120000) Then Throw New TimeoutException("still running; open windows: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.GetType().Name & " " & f.Text)))
        If ex IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex).Throw()
        Dim err As String = Nothing
        If errors.TryDequeue(err) Then Throw New Exception("a handler threw: " & err)
    End Sub

    ''' <summary>
    ''' Engine, equipment eqid (0 unless named) and communication running on side 0 (host) or 1
    ''' (equipment), as formMain's buttons start them; a change of side or eqid stops the engine first.
    ''' </summary>
    Public Sub Side(s As Integer, Optional eqid As Integer = 0)
        Dim cbSide As ComboBox = Ctl(Of ComboBox)(Main, "cbSide")
        Dim cbEqid As ComboBox = Ctl(Of ComboBox)(Main, "cbEqid")
        If Not Ctl(Of Button)(Main, "btnStart").Enabled AndAlso cbSide.SelectedIndex = s AndAlso cbEqid.SelectedIndex = eqid Then Return
        If Not Ctl(Of Button)(Main, "btnStart").Enabled Then Click(Main, "btnStop")
        cbSide.SelectedIndex = s
        cbEqid.SelectedIndex = eqid
        Click(Main, "btnStart")
        Click(Main, "btnEqStart")
        Click(Main, "btnEnable")
        Assert.True(PumpUntil(Function() Ctl(Of Control)(Main, "lampGEMconnection").BackColor = Drawing.Color.Lime, 5000), LogText())
    End Sub

    ''' <summary>Stops the engine and starts it again on side s: the engine's tables read anew.</summary>
    Public Sub Restart(s As Integer)
        If Not Ctl(Of Button)(Main, "btnStart").Enabled Then Click(Main, "btnStop")
        Side(s)
    End Sub

    ''' <summary>The log window's text.</summary>
    Public Function LogText() As String
        Return Ctl(Of TextBox)(Win("formLog"), "txtLog").Text
    End Function

    ''' <summary>The log window's text written while action ran.</summary>
    Public Function LogOf(action As Action) As String
        Dim n As Integer = LogText().Length
        action()
        Pump(100)
        Return LogText().Substring(n)
    End Function

    ''' <summary>Opens a window through formMain's button; the window of that type name.</summary>
    Public Function Open(button As String, name As String) As Form
        Click(Main, button)
        Dim f As Form = Win(name)
        Assert.NotNull(f)
        Return f
    End Function

    ''' <summary>The engine stand-in's log written while action ran.</summary>
    Public Function EngineOf(action As Action) As String
        Dim n As Integer = EngineLog().Length
        action()
        Pump(100)
        Return EngineLog().Substring(n)
    End Function

    ''' <summary>Runs action with formMain's send mode on non-blocking (callback); blocking again after.</summary>
    Public Sub NonBlocking(action As Action)
        Dim cb As ComboBox = Ctl(Of ComboBox)(Main, "cbBlock")
        cb.SelectedIndex = 0
        Try
            action()
        Finally
            cb.SelectedIndex = 1
        End Try
    End Sub

    ''' <summary>The engine stand-in's log file.</summary>
    Public Function EngineLog() As String
        Dim f As String = Path.Combine(Root, "dshgemlib", "logx", "common.log")
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class

<CollectionDefinition("engine")>
Public Class EngineCollection
    Implements ICollectionFixture(Of Sim)
End Class
