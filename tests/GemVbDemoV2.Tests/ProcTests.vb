Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ObdeLia
Imports Xunit

''' <summary>
''' Primary messages received: the stand-in's peer sends none, so each is handed to the poll
''' dispatch (poll.do_poll_msg_proc) as the poll thread would; the reply goes out through the engine.
''' </summary>
<Collection("engine")>
Public Class ProcTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    ''' <summary>A received message SxFy whose body the calls to A, U4 and L build.</summary>
    Private Class Rcvd
        Public m As DshMessage
        Sub New(s As Integer, f As Integer)
            m.stream = s
            m.function = f
            m.wbit = 1
            m.length = 1024
            m.buffer = Marshal.AllocCoTaskMem(1024)
            HSMS.D_InitItemPut(m)
        End Sub
        Function L(n As Integer) As Rcvd
            HSMS.D_PutItem(m, HSMS.F_L, "", n)
            Return Me
        End Function
        Function A(t As String) As Rcvd
            HSMS.D_PutItem(m, HSMS.F_A, t, t.Length)
            Return Me
        End Function
        Function U4(v As Integer) As Rcvd
            HSMS.D_PutItem(m, HSMS.F_U4, v, 1)
            Return Me
        End Function
    End Class

    ''' <summary>Dispatches msg as received with trid; the engine's log meanwhile.</summary>
    Private Function Receive(msg As Rcvd, trid As UInteger) As String
        Return sim.EngineOf(Sub()
                                sim.Main.poll_class.do_poll_msg_proc(sim.Main.eqid, trid, msg.m)
                                Marshal.FreeCoTaskMem(msg.m.buffer)
                            End Sub)
    End Function

    <Fact>
    Public Sub EquipmentAnswersDateTimeProgramAndFormattedProgramRequests()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim eng As String = Receive(New Rcvd(2, 17), 201)
                    Assert.Matches("S2F18 reply trid=201 <A """ & DateTime.Now.ToString("yyyyMMdd") & "\d{8}"">", eng)

                    Dim log As String = sim.LogOf(Sub() eng = Receive(New Rcvd(7, 5).A("PPID001"), 202))
                    Assert.Contains("-----> S7F5 trid = 202", log)
                    Assert.Contains("    ppid   = PPID001", log)
                    Assert.Contains("S7F6 reply trid=202 <L[2] <A ""PPID001""> <A ""pp body 001"">>", eng)

                    log = sim.LogOf(Sub() eng = Receive(New Rcvd(7, 25).A("NO_FPP"), 203))
                    Assert.Contains("    fppid   = NO_FPP", log)
                    Assert.Contains("S7F26 reply trid=203 <L[4] <A ""NO_FPP"">", eng)
                End Sub)
    End Sub

    <Fact>
    Public Sub RemoteCommandIsAnsweredWithTheAckChosenInTheAckWindow()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim cmd As Func(Of Rcvd) = Function() New Rcvd(2, 41).L(2).A("PP-Start").L(1).L(2).A("CARRIERID").A("CAR_R1")
                    Dim log As String = ""
                    Dim eng As String = ""
                    log = sim.LogOf(Sub() eng = Receive(cmd(), 211))
                    Assert.Contains(" S2F41 : Remote Host Command Received", log)
                    Assert.Contains("PP-Start", log)
                    Assert.Contains("CAR_R1", log)
                    Assert.Contains("S2F42 reply trid=211 <L[4] <I4 0> <I4 0> <L[0]>", eng)

                    Dim ack As Form = sim.Open("btnAck", "formAckSet")
                    Try
                        Ctl(Of ComboBox)(ack, "cbS2F41").SelectedIndex = 2
                        Click(ack, "btnSet")
                        eng = Receive(cmd(), 212)
                        Click(ack, "btnDefault")
                    Finally
                        ack.Close()
                    End Try
                    Assert.Contains("S2F42 reply trid=212 <L[4] <I4 2> <I4 3> <L[3] <A ""CARRIERID""> <A ""?????""> <A ""?????"">>", eng)
                    Assert.Contains("S2F42 reply trid=213 <L[4] <I4 0> <I4 0> <L[0]>", Receive(cmd(), 213))
                End Sub)
    End Sub

    <Fact>
    Public Sub HostAnswersAnEventReport()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim eng As String = ""
                    Dim log As String = sim.LogOf(Sub() eng = Receive(New Rcvd(6, 11).L(3).U4(1).U4(15600).L(0), 221))
                    Assert.Contains("-----> S6F11 trid = 221", log)
                    Assert.Contains("15600", log)
                    Assert.Contains("S6F12 reply trid=221 <B 0>", eng)
                End Sub)
    End Sub
End Class
