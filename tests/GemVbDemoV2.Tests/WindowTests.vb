Imports System.Windows.Forms
Imports GemVbDemoV2.PrinoRix
Imports Xunit

''' <summary>
''' formPP, formV, formSV, the refresh period of the grid view (formTimerValue), formTRACE's and
''' formLIMIT's host sends, formPort's set-all, formS10F1's text list, formRCP's S15F17,
''' and the WP monitor panel.
''' </summary>
<Collection("engine")>
Public Class WindowTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    <Fact>
    Public Sub ProcessProgramIsAllocatedStoredReadAndDeleted()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnPp", "formPP")
                    Try
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        Assert.Contains("  pp_class.alloc_id() ei = 0", sim.LogOf(Sub() Answer(Sub() Click(f, "btnAlloc"), text:="PP_T1")))
                        Assert.Equal("PP_T1", cb.Text)
                        Ctl(Of TextBox)(f, "txtPpbody").Text = "body of PP_T1"
                        Assert.Contains("  pp_class.set()  ei=0", sim.LogOf(Sub() Click(f, "btnSetInfo")))
                        Dim log As String = sim.LogOf(Sub() Click(f, "btnGetInfo"))
                        Assert.Contains("  pp_class.get() ei = 0", log)
                        Assert.Contains("body of PP_T1", log)
                        Ctl(Of TextBox)(f, "txtState").Text = "2"
                        Click(f, "btnSetState")
                        Assert.Contains("state = 2", sim.LogOf(Sub() Click(f, "btnGetState")))
                        Assert.Contains("      1. PP_T1", sim.LogOf(Sub() Click(f, "btnGetList")))
                        cb.SelectedIndex = cb.Items.IndexOf("PP_T1")
                        Click(f, "btnDelIno")
                        Assert.DoesNotContain("PP_T1", cb.Items.Cast(Of String)())
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub HostSendsTheProcessProgramMessagesOfTheChosenPpid()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnPp", "formPP")
                    Try
                        Assert.False(Ctl(Of Button)(f, "btnSendS7F27").Enabled)
                        Assert.Equal("PPID001", Ctl(Of ComboBox)(f, "cbId").Text)
                        Ctl(Of TextBox)(f, "txtLength").Text = "123"
                        Dim eng As String = sim.EngineOf(Sub()
                                                              Assert.Contains("  S7F1 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnSendS7F1")))
                                                              Assert.Contains("  S7F3 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnSendS7F3")))
                                                              Assert.Contains("  S7F5 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnSendS7F5")))
                                                              Click(f, "btnReset")
                                                              Click(f, "btnAdd")
                                                              Click(f, "btnAdd")
                                                              Assert.Contains("  S7F17 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnSendS7F17")))
                                                              Assert.Contains("  S7F19 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnSendS7F19")))
                                                          End Sub)
                        Assert.Contains("S7F1 PPID=""PPID001""", eng)
                        Assert.Contains("123", eng)
                        Assert.Contains("S7F3_Ext {ppid=""PPID001"" name="""" state=0 ppbody=""pp body 001""}", eng)
                        Assert.Contains("S7F5 PPID=""PPID001""", eng)
                        Assert.Contains("S7F17 delete PPID=[""PPID001"",""PPID001""]", eng)
                        Assert.Contains("S7F19 current EPPD request", eng)

                        Ctl(Of ComboBox)(f, "cbId").Text = "NO_SUCH_PP"
                        Assert.Contains("  ?? NO_SUCH_PP not found", sim.LogOf(Sub() Click(f, "btnSendS7F3")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub EquipmentSendsS7F27AndS7F29()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnPp", "formPP")
                    Try
                        Assert.False(Ctl(Of GroupBox)(f, "gbS7F17").Enabled)
                        Ctl(Of TextBox)(f, "txtLength").Text = "77"
                        Dim eng As String = sim.EngineOf(Sub()
                                                              Assert.Contains("  S7F27 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnSendS7F27")))
                                                              Assert.Contains("    ppgnt = 0", sim.LogOf(Sub() Click(f, "btnSendS7F29")))
                                                          End Sub)
                        Assert.Contains("S7F27 ", eng)
                        Assert.Contains("PPID001", eng)
                        Assert.Contains("LENGTH=77 -> S7F30 PPGNT=0", eng)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub StatusVariableWindowReadsAndSetsTheChosenSv()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnSv", "formSV")
                    Try
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        Dim val As TextBox = Ctl(Of TextBox)(f, "txtVal")
                        cb.SelectedIndex = cb.Items.IndexOf("ControlState")
                        Assert.Equal("1", val.Text)
                        Assert.Contains("    fmt   = U4", sim.LogOf(Sub() Click(f, "btnGetFormat")))
                        Assert.Contains("    max     = 5", sim.LogOf(Sub() Click(f, "btnGetMax")))
                        val.Text = "3"
                        Assert.Contains("  set OK", sim.LogOf(Sub() Click(f, "btnSetVal")))
                        Assert.Contains("    value   = 3", sim.LogOf(Sub() Click(f, "btnGetVal")))

                        cb.SelectedIndex = cb.Items.IndexOf("CarrierID")
                        val.Text = "CAR_T"
                        Click(f, "btnSetVal")
                        Assert.Contains("    value   = CAR_T", sim.LogOf(Sub() Click(f, "btnGetVal")))

                        cb.SelectedIndex = -1
                        Assert.Contains("!! svid invalid", sim.LogOf(Sub() Click(f, "btnGetVal")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub VariableWindowChecksRangesReadsArraysAndRunsTheVsetLoop()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnV", "formV")
                    Try
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        Dim val As TextBox = Ctl(Of TextBox)(f, "txtVal")
                        cb.SelectedIndex = cb.Items.IndexOf("ChamberTemp")
                        Assert.Contains("    size    = 5", sim.LogOf(Sub() Click(f, "btnGetArraySize")))
                        cb.SelectedIndex = cb.Items.IndexOf("ProcessTime")
                        Dim log As String = sim.LogOf(Sub() Click(f, "btnGetArrayVal"))
                        Assert.Contains("    U4        value : ", log)
                        Assert.Contains("    60 ", log)
                        cb.SelectedIndex = cb.Items.IndexOf("ChamberTemp")
                        val.Text = "600"
                        Assert.Contains("        val > max", sim.LogOf(Sub() Click(f, "btnCheckVal")))
                        val.Text = "-1"
                        Assert.Contains("        min < val", sim.LogOf(Sub() Click(f, "btnCheckVal")))
                        val.Text = "250"
                        Assert.Contains("        min >= val <= max", sim.LogOf(Sub() Click(f, "btnCheckVal")))

                        Assert.Contains("i=99", sim.LogOf(Sub() Click(f, "btnVset")))
                        cb.SelectedIndex = cb.Items.IndexOf("VsetText1")
                        Assert.Equal("59700", val.Text)
                        cb.SelectedIndex = cb.Items.IndexOf("VsetText2")
                        Assert.Equal("89500", val.Text)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub GridViewRefreshPeriodIsSetThroughTheTimerValueDialog()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim dv As Form = sim.Open("btnDv", "formDV")
                    Try
                        Click(dv, "btnShowDgv")
                        Dim g As Form = Win("formDgv")
                        Assert.NotNull(g)
                        Dim menu As ToolStripMenuItem = [Get](Of ToolStripMenuItem)(g, "menuTimerInterval")
                        Dim refused As Boolean
                        Answer(Sub() menu.PerformClick(), other:=Sub(t)
                                                                      Ctl(Of ComboBox)(t, "cbInterval").Text = "0"
                                                                      Click(t, "btnOK")
                                                                      refused = t.Visible
                                                                      Ctl(Of ComboBox)(t, "cbInterval").Text = "5"
                                                                      Click(t, "btnOK")
                                                                  End Sub)
                        Assert.True(refused)
                        Assert.Equal(5000, [Get](Of Timer)(g, "timer1").Interval)

                        Dim shown As String = ""
                        Answer(Sub() menu.PerformClick(), other:=Sub(t)
                                                                      shown = Ctl(Of TextBox)(t, "txtV").Text
                                                                      Ctl(Of ComboBox)(t, "cbInterval").Text = "8"
                                                                      Click(t, "btnCancel")
                                                                  End Sub)
                        Assert.Equal("5", shown)
                        Assert.Equal(5000, [Get](Of Timer)(g, "timer1").Interval)
                        g.Close()
                    Finally
                        dv.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub TraceInitializeIsSentOnlyWhenConfirmedAndTheEntriesHold()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnTrace", "formTRACE")
                    Try
                        Assert.Equal("TR001", Ctl(Of ComboBox)(f, "cbId").Text)
                        Assert.Equal(2, Ctl(Of ListBox)(f, "lstSvId").Items.Count)
                        Dim eng As String = sim.EngineOf(Sub()
                                                              Answer(Sub() Click(f, "btnS2F23"), confirm:=False)
                                                              Ctl(Of TextBox)(f, "txtSvCount").Text = "3"
                                                              Assert.Contains(" !!-2 設定した情報を確認してください。 x=5", sim.LogOf(Sub() Answer(Sub() Click(f, "btnS2F23"))))
                                                              Ctl(Of TextBox)(f, "txtSvCount").Text = ""
                                                              Assert.Contains(" !!-1 設定した情報を確認してください。", sim.LogOf(Sub() Answer(Sub() Click(f, "btnS2F23"))))
                                                              Ctl(Of TextBox)(f, "txtSvCount").Text = "abc"
                                                              Assert.Contains(" !!-1 設定した情報を確認してください。", sim.LogOf(Sub() Answer(Sub() Click(f, "btnS2F23"))))
                                                          End Sub)
                        Assert.DoesNotContain("S2F23", eng)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub TraceInitializeSendsTheWindowsTrace()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnTrace", "formTRACE")
                    Try
                        Ctl(Of TextBox)(f, "txtTotSmp").Text = "20"
                        Ctl(Of TextBox)(f, "txtSvCount").Text = "1"
                        Dim eng As String = sim.EngineOf(Sub() Answer(Sub() Click(f, "btnS2F23")))
                        Assert.True(PumpUntil(Function() sim.LogText().Contains(" tiaack = 0"), 3000))
                        Assert.Contains("S2F23 {trid=""TR001""", eng)
                        Assert.Contains("totsmp=20 repgsz=1 svid_count=1 svid_list=[8194]} -> S2F24 TIAACK=0", eng)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub LimitWindowSendsTheListedVariablesLimitsWithS2F45()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnLimit", "formLIMIT")
                    Try
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        cb.SelectedIndex = cb.Items.IndexOf("ChamberTemp")
                        Click(f, "btnReset")
                        Click(f, "btnAdd")
                        Dim eng As String = sim.EngineOf(Sub() Click(f, "btnS2F45"))
                        Assert.True(PumpUntil(Function() sim.LogText().Contains("  ! send_class send_S2F45 Callback() end_status = 0"), 3000))
                        Assert.Contains("S2F45 {count=1 limit_list=[{vid=9003 format=36 asize=1 count=2 limit_id=[1,2] upperdb=[150,50] lowerdb=[140,40]}]} -> S2F46 VLAACK=0", eng)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub PortSetAllPutsTheThreeParametersOnTheAction()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnPort", "formPort")
                    Try
                        Click(f, "btnAdd")
                        Click(f, "btnSetAll")
                        Assert.Equal("3", Ctl(Of TextBox)(f, "txtCount").Text)
                        Assert.Equal({"PARA00001", "PARA00002", "PARA00003"}, Ctl(Of ListBox)(f, "lstPara").Items.Cast(Of String)())
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub MonitorStepButtonPassesTheWaitingLoadStepOn()
        sim.Run(Sub()
                    sim.Side(1)
                    Click(sim.Main, "btnWpStart")
                    Try
                        Dim m As Form = Win("formMonitor")
                        Assert.NotNull(m)
                        Dim verify As Button = Ctl(Of Button)(m, "btnVerifyId")
                        Assert.True(PumpUntil(Function() DshWpInfo.get_load_state() = 4 AndAlso verify.Enabled, 10000), sim.LogText())
                        Assert.True(Ctl(Of Button)(m, "btnLoad1").Enabled)

                        Dim msg As New DshWpInfo.DSH_WP_MSG With {.code = 785}
                        Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocCoTaskMem(Runtime.InteropServices.Marshal.SizeOf(msg))
                        Runtime.InteropServices.Marshal.StructureToPtr(msg, p, False)
                        DshWpInfo.wp_load.msg_queue.put(p)
                        Pump(500)
                        Assert.Equal(4, DshWpInfo.get_load_state())

                        Dim eng As String = sim.EngineOf(Sub()
                                                              verify.PerformClick()
                                                              Assert.False(verify.Enabled)
                                                              Assert.True(PumpUntil(Function() DshWpInfo.get_load_state() = 8, 10000), sim.LogText())
                                                          End Sub)
                        Assert.Contains("S6F11 ceid=15795", eng)
                        Assert.Contains("S6F11 ceid=15797", eng)
                        Assert.True(Ctl(Of Button)(m, "btnSlotMap").Enabled)
                    Finally
                        Click(sim.Main, "btnWpStop")
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub MonitorLocalRemoteAndResetChangeThePanel()
        sim.Run(Sub()
                    sim.Side(1)
                    Click(sim.Main, "btnMonitor")
                    Dim m As Form = Win("formMonitor")
                    Try
                        Dim ctrl As TextBox = Ctl(Of TextBox)(m, "txtControl")
                        Ctl(Of Button)(m, "btnRemote").Enabled = True
                        Click(m, "btnRemote")
                        Assert.Equal("ONLINE, REMOTE", ctrl.Text)
                        Assert.True(Ctl(Of Button)(m, "btnLocal").Enabled)
                        Assert.False(Ctl(Of Button)(m, "btnRemote").Enabled)
                        Click(m, "btnLocal")
                        Assert.Equal("ONLINE, LOCAL", ctrl.Text)
                        Assert.True(Ctl(Of Button)(m, "btnRemote").Enabled)

                        Dim sv As New ObdeLia.DshSV(0, 8194UI)
                        Assert.Contains("1", ObdeLia.DshLib.ptr_to_string(sv.value, sv.format))
                        sv.Dispose()

                        Ctl(Of TextBox)(m, "txtAlarm").Text = "alarm"
                        Ctl(Of TextBox)(m, "txtTMsg").Text = "message"
                        Click(m, "btnReset")
                        Assert.Equal("", Ctl(Of TextBox)(m, "txtAlarm").Text)
                        Assert.Equal("", Ctl(Of TextBox)(m, "txtTMsg").Text)
                    Finally
                        m.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub TerminalTextListTakesAtMost32Lines()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnTermMsg", "formS10F1")
                    Try
                        For i As Integer = 1 To 33
                            Click(f, "btnAdd")
                        Next
                        Dim log As String = sim.LogOf(Sub() Click(f, "btnSendS10F5"))
                        Assert.Contains("S10F5 send_wait() ei = 0", log)
                        Assert.Equal(32, Text.RegularExpressions.Regex.Matches(log, "This is a sample text.").Count)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub RecipeS15F17IsSentOnlyWithANumericSecurityCode()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnRcp", "formRCP")
                    Try
                        Ctl(Of TextBox)(f, "txtSecCode").Text = ""
                        Assert.DoesNotContain("send_S15F17() ei", sim.LogOf(Sub() Click(f, "btnS15F17")))
                        Ctl(Of TextBox)(f, "txtSecCode").Text = "1"
                        Click(f, "btnS15F17")
                        Assert.True(PumpUntil(Function() sim.LogText().Contains("send_S15F17() end_status = 0"), 3000), sim.LogText())
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub
End Class
