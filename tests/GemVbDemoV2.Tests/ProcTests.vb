Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports GemVbDemoV2.PrinoRix
Imports Xunit

''' <summary>
''' Primary messages received: each is dropped as a file into the engine stand-in's folder for
''' the other side (recv/eq0), which the program's poll takes and dispatches; the reply goes out
''' through the engine.
''' </summary>
<Collection("engine")>
Public Class ProcTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    ''' <summary>
    ''' Drops msg ("SxFy W &lt;...&gt;") as received and waits for the program's reply to it, sent with
    ''' the trid the message came with; the engine's log meanwhile.
    ''' </summary>
    Private Function Receive(msg As String) As String
        Dim dir As String = Path.Combine(sim.Root, "recv", "eq" & sim.Main.eqid)
        Dim sf As Match = Regex.Match(msg, "^S(\d+)F(\d+)")
        Dim reply As String = "S" & sf.Groups(1).Value & "F" & (CInt(sf.Groups(2).Value) + 1) & " reply trid="
        Dim n As Integer = sim.EngineLog().Length
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, ".new"), msg)
        File.Move(Path.Combine(dir, ".new"), Path.Combine(dir, Guid.NewGuid().ToString("N")))
        Assert.True(PumpUntil(Function() sim.EngineLog().Substring(n).Contains(reply), 5000), sim.EngineLog().Substring(n))
        Pump(100)
        Dim eng As String = sim.EngineLog().Substring(n)
        Assert.Contains(reply & Regex.Match(eng, "received " & sf.Value & "( W)? trid=(\d+)").Groups(2).Value & " ", eng)
        Return eng
    End Function

    <Fact>
    Public Sub EquipmentAnswersDateTimeProgramAndFormattedProgramRequests()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim eng As String = Receive("S2F17 W")
                    Assert.Matches("S2F18 reply trid=\d+ <A """ & DateTime.Now.ToString("yyyyMMdd") & "\d{8}"">", eng)

                    Dim log As String = sim.LogOf(Sub() eng = Receive("S7F5 W <A ""PPID001"">"))
                    Assert.Contains("-----> S7F5 trid = ", log)
                    Assert.Contains("    ppid   = PPID001", log)
                    Assert.Contains(" <L[2] <A ""PPID001""> <A ""pp body 001"">>", eng)

                    log = sim.LogOf(Sub() eng = Receive("S7F25 W <A ""NO_FPP"">"))
                    Assert.Contains("    fppid   = NO_FPP", log)
                    Assert.Contains(" <L[4] <A ""NO_FPP"">", eng)
                End Sub)
    End Sub

    <Fact>
    Public Sub RemoteCommandIsAnsweredWithTheAckChosenInTheAckWindow()
        sim.Run(Sub()
                    sim.Side(1)
                    Const cmd As String = "S2F41 W <L[2] <A ""PP-Start""> <L[1] <L[2] <A ""CARRIERID""> <A ""CAR_R1"">>>>"
                    Dim eng As String = ""
                    Dim log As String = sim.LogOf(Sub() eng = Receive(cmd))
                    Assert.Contains(" S2F41 : Remote Host Command Received", log)
                    Assert.Contains("PP-Start", log)
                    Assert.Contains("CAR_R1", log)
                    Assert.Contains(" <L[4] <I4 0> <I4 0> <L[0]>", eng)

                    Dim ack As Form = sim.Open("btnAck", "formAckSet")
                    Try
                        Ctl(Of ComboBox)(ack, "cbS2F41").SelectedIndex = 2
                        Ctl(Of ComboBox)(ack, "cbS16F5").SelectedIndex = 0
                        Click(ack, "btnSet")
                        eng = Receive(cmd)
                        Assert.Contains(" <L[4] <A ""PRJ1""> <I4 0>", Receive("S16F5 W <L[4] <U4 1> <A ""PRJ1""> <A ""START""> <L[0]>>"))
                        Click(ack, "btnDefault")
                    Finally
                        ack.Close()
                    End Try
                    Assert.Contains(" <L[4] <I4 2> <I4 3> <L[3] <A ""CARRIERID""> <A ""?????""> <A ""?????"">>", eng)
                    Assert.Contains(" <L[4] <I4 0> <I4 0> <L[0]>", Receive(cmd))
                End Sub)
    End Sub

    <Fact>
    Public Sub EquipmentTakesATraceRequest()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim eng As String = ""
                    Dim log As String = sim.LogOf(Sub() eng = Receive("S2F23 W <L[5] <A ""TR9""> <A ""000001""> <U4 3> <U4 1> <L[1] <U4 8194>>>"))
                    Assert.Contains("-----> S2F23 trid = ", log)
                    Assert.Contains("TR9", log)
                    Assert.Contains(" <B 0>", eng)
                End Sub)
    End Sub

    <Fact>
    Public Sub EquipmentAnswersAReticleTransferJobRequest()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim eng As String = ""
                    Dim log As String = sim.LogOf(Sub() eng = Receive("S3F35 W <L[7] <A ""PodIn""> <A ""POD1""> <U1 1> <U1 2> <L[0]> <L[0]> <L[0]>>"))
                    Assert.Contains(" S3F35 : Reticle Transfer Job Request", log)
                    Assert.Contains("S3F36 reply trid=", eng)
                End Sub)
    End Sub

    <Fact>
    Public Sub HostAnswersEventAndAlarmReports()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim eng As String = ""
                    Dim log As String = sim.LogOf(Sub() eng = Receive("S6F11 W <L[3] <U4 1> <U4 15600> <L[0]>>"))
                    Assert.Contains("-----> S6F11 trid = ", log)
                    Assert.Contains("15600", log)
                    Assert.Contains(" <B 0>", eng)

                    log = sim.LogOf(Sub() eng = Receive("S5F1 W <L[3] <B 129> <U4 1> <A ""Door open"">>"))
                    Assert.Contains("  S5F1 : Alarm Report", log)
                    Assert.Contains("Door open", log)
                    Assert.Contains(" <B 0>", eng)
                End Sub)
    End Sub

    Private Shared Sub WaitFor(state As Func(Of Integer), value As Integer)
        Assert.True(PumpUntil(Function() state() = value, 10000), "state " & state() & ", not " & value)
    End Sub

    ''' <summary>
    ''' The equipment's wafer-processing cycle from WP開始, fed by the host's messages, runs through
    ''' the unload to the next carrier, and its event reports carry the recipe and job ids.
    ''' </summary>
    <Fact>
    Public Sub EquipmentCycleFromTheHostsMessagesReportsTheRecipeAndJobIdsAndReachesTheNextCarrier()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim n As Integer = sim.EngineLog().Length
                    Click(sim.Main, "btnWpStart")
                    Try
                        WaitFor(AddressOf DshWpInfo.get_load_state, 4)
                        Receive("S3F17 W <L[5] <U4 1> <A ""ProceedWithCarrier""> <A ""CARID_01""> <U1 1> <L[1] <L[2] <A ""ContentMap""> <L[2] <L[2] <A ""LOT1""> <A ""W01"">> <L[2] <A ""LOT1""> <A ""W02"">>>>>>")
                        WaitFor(AddressOf DshWpInfo.get_load_state, 8)
                        Receive("S3F17 W <L[5] <U4 2> <A ""ProceedWithCarrier""> <A ""CARID_01""> <U1 1> <L[1] <L[2] <A ""SlotMap""> <L[2] <U1 3> <U1 3>>>>>")
                        WaitFor(AddressOf DshWpInfo.get_proc_state, 101)
                        Receive("S15F13 W <L[5] <U4 3> <BOOL 0> <A ""RCP1""> <L[0]> <A ""step1 step2"">>")
                        WaitFor(AddressOf DshWpInfo.get_proc_state, 9)
                        Receive("S16F11 W <L[7] <U4 4> <A ""PRJ1""> <B 13> <L[1] <L[2] <A ""CARID_01""> <L[2] <U1 1> <U1 2>>>> <L[3] <U1 1> <A ""RCP1""> <L[0]>> <BOOL 1> <L[0]>>")
                        WaitFor(AddressOf DshWpInfo.get_proc_state, 10)
                        Receive("S14F9 W <L[3] <A ""CJ1""> <A ""ControlJob""> <L[2] <L[2] <A ""ObjID""> <A ""CJ1"">> <L[2] <A ""ProcessingCtrlSpec""> <L[1] <L[3] <A ""PRJ1""> <L[0]> <L[0]>>>>>>")
                        WaitFor(AddressOf DshWpInfo.get_proc_state, 16)
                        Receive("S14F11 W <L[2] <A ""CJ1""> <L[0]>>")
                        Assert.True(PumpUntil(Function() DshWpInfo.get_load_state() = 4 AndAlso DshWpInfo.get_carid() = "CARID_02", 30000), sim.LogText())
                        Dim eng As String = sim.EngineLog().Substring(n)
                        Assert.Contains("8226=""RCP1""", eng)
                        Assert.Contains("8227=""PRJ1""", eng)
                        Assert.Contains("8229=""CJ1""", eng)
                    Finally
                        ' the engine's variables keep this cycle's values; a new start sets them afresh
                        Click(sim.Main, "btnWpStop")
                        Pump(300)
                        Click(sim.Main, "btnStop")
                    End Try
                End Sub)
    End Sub
End Class
