Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>formMain: engine, equipment and communication, the window buttons, the WP panel buttons.</summary>
<Collection("engine")>
Public Class MainTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    <Fact>
    Public Sub DisableAndEnableFollowTheEnginesCallbacks()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim lamp As Control = Ctl(Of Control)(sim.Main, "lampGEMconnection")
                    Assert.Contains(" disable() ei=0", sim.LogOf(Sub() Click(sim.Main, "btnDisable")))
                    Assert.True(PumpUntil(Function() lamp.BackColor = Color.Black, 3000))
                    Assert.True(Ctl(Of Button)(sim.Main, "btnEnable").Enabled)
                    Assert.False(Ctl(Of Button)(sim.Main, "btnDisable").Enabled)
                    Assert.Contains("GemDisable", sim.EngineLog())

                    Click(sim.Main, "btnEnable")
                    Assert.Equal(Color.Yellow, lamp.BackColor)
                    Assert.True(PumpUntil(Function() lamp.BackColor = Color.Lime, 3000))
                    Assert.False(Ctl(Of Button)(sim.Main, "btnCancel").Enabled)
                    Assert.True(Ctl(Of Button)(sim.Main, "btnDisable").Enabled)
                End Sub)
    End Sub

    <Fact>
    Public Sub ClosingIsRefusedWhileTheEngineRunsAndStopClosesTheWindows()
        sim.Run(Sub()
                    sim.Side(0)
                    Assert.Equal({"ｴﾝｼﾞﾝを停止してから終了してください。"}, Answer(Sub() sim.Main.Close()))
                    Assert.True(sim.Main.Visible, "visible")

                    Ctl(Of ComboBox)(sim.Main, "cbEqid").SelectedIndex = 1
                    Assert.Contains("!! EQ not active", sim.LogOf(Sub() Click(sim.Main, "btnEqStop")))
                    Pump(200)
                    Ctl(Of ComboBox)(sim.Main, "cbEqid").SelectedIndex = 0

                    sim.Open("btnSv", "formSV")
                    sim.Open("btnV", "formV")
                    Ctl(Of ComboBox)(sim.Main, "cbEqid").SelectedIndex = 1
                    Dim log As String = sim.LogOf(Sub() Click(sim.Main, "btnStop"))
                    Ctl(Of ComboBox)(sim.Main, "cbEqid").SelectedIndex = 0
                    Assert.Contains("---- Equipment Stopped", log)
                    Assert.Contains("---- Engine Stopped", log)
                    Assert.Null(Win("formSV"))
                    Assert.Null(Win("formV"))
                    Assert.True(Ctl(Of Button)(sim.Main, "btnStart").Enabled, "start")
                    Assert.False(Ctl(Of Button)(sim.Main, "btnEqStart").Enabled, "eqstart")
                    Assert.Contains("GemTerminateLibrary", sim.EngineLog())

                    ' equip02.cnf does not exist: the failed start leaves the slot free for the next one.
                    Click(sim.Main, "btnStart")
                    Ctl(Of ComboBox)(sim.Main, "cbEqid").SelectedIndex = 2
                    Assert.Contains("Equipment Start Failed", sim.LogOf(Sub() Click(sim.Main, "btnEqStart")))
                    Ctl(Of ComboBox)(sim.Main, "cbEqid").SelectedIndex = 0
                    Assert.Contains("Equipment Started Successfully", sim.LogOf(Sub() Click(sim.Main, "btnEqStart")))
                    Click(sim.Main, "btnStop")
                End Sub)
    End Sub

    <Fact>
    Public Sub EachWindowOpensOnceFromItsButtonAndClosingFreesTheButton()
        sim.Run(Sub()
                    sim.Side(0)
                    For Each w As String() In {
                        ({"btnAl", "formAL"}), ({"btnCar", "formCAR"}), ({"btnCe", "formCE"}), ({"btnCj", "formCJ"}),
                        ({"btnDv", "formDV"}), ({"btnEc", "formEC"}), ({"btnLimit", "formLIMIT"}), ({"btnPp", "formPP"}),
                        ({"btnFpp", "formFPP"}), ({"btnPrj", "formPRJ"}), ({"btnRcp", "formRCP"}), ({"btnRp", "formRP"}),
                        ({"btnSpool", "formSPOOL"}), ({"btnSubst", "formSUBST"}), ({"btnSv", "formSV"}), ({"btnV", "formV"}),
                        ({"btnTrace", "formTRACE"}), ({"btnTermMsg", "formS10F1"}), ({"btnMsgSend", "formSendReq"}),
                        ({"btnS2F41", "formS2F41"}), ({"btnS2F49", "formS2F49"}), ({"btnS3F17", "formS3F17"}),
                        ({"btnPort", "formPort"}), ({"btnAck", "formAckSet"})}
                        Dim boxes As List(Of String) = Answer(Sub()
                                                Dim f As Form = sim.Open(w(0), w(1))
                                                Assert.False(Ctl(Of Button)(sim.Main, w(0)).Enabled, w(0))
                                                f.Close()
                                            End Sub)
                        Assert.True(boxes.Count = 0, w(1) & ": " & String.Join("|", boxes))
                        Assert.Null(Win(w(1)))
                        Assert.True(Ctl(Of Button)(sim.Main, w(0)).Enabled, w(0))
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub StateButtonLogsTheWpStatesAndMonitorButtonOpensThePanelOnce()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim log As String = sim.LogOf(Sub() Click(sim.Main, "btnState"))
                    Assert.Contains("***** WP state", log)
                    Assert.Contains("  load    state    : ", log)
                    Assert.Contains("  unload state     : ", log)

                    Click(sim.Main, "btnMonitor")
                    Dim m As Form = Win("formMonitor")
                    Assert.NotNull(m)
                    Assert.False(Ctl(Of Button)(sim.Main, "btnMonitor").Enabled)
                    m.Close()
                    Assert.True(Ctl(Of Button)(sim.Main, "btnMonitor").Enabled)
                End Sub)
    End Sub
End Class
