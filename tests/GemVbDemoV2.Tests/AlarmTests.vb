Imports System.Windows.Forms
Imports Xunit

''' <summary>formAL: the alarm table, S5F3/S5F5 on the host side, S5F1 and its repetition on the equipment side.</summary>
<Collection("engine")>
Public Class AlarmTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    <Fact>
    Public Sub ReadsAndSetsTheAlarmTable()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnAl", "formAL")
                    Try
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        Assert.Equal({"TempHigh", "PressureLow", "DoorOpen"}, cb.Items.Cast(Of String)())
                        Assert.Contains("     2 PressureLow", sim.LogOf(Sub() Click(f, "btnGetList")))
                        cb.SelectedIndex = 0
                        Assert.Contains("    name = TempHigh", sim.LogOf(Sub() Click(f, "btnName")))
                        Assert.Contains("    alcd = 0x04", sim.LogOf(Sub() Click(f, "btnAlcd")))
                        Assert.Contains("    altx = Chamber temperature high", sim.LogOf(Sub() Click(f, "btnAltx")))
                        Assert.Contains("    ON時 ceid = 3001", sim.LogOf(Sub() Click(f, "btnCeOn")))
                        Assert.Contains("    OFF時 ceid = 3002", sim.LogOf(Sub() Click(f, "btnCeOff")))

                        Ctl(Of ComboBox)(f, "cbOnOff").SelectedIndex = 0
                        Assert.Contains("GemSetAlEnabled alid=1 on=0", sim.EngineOf(Sub() Click(f, "btnSetEnable")))
                        Assert.Contains("    無効", sim.LogOf(Sub() Click(f, "btnGetEnabled")))
                        Ctl(Of ComboBox)(f, "cbOnOff").SelectedIndex = 1
                        Click(f, "btnSetEnable")
                        Assert.Contains("    有効", sim.LogOf(Sub() Click(f, "btnGetEnabled")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub HostSendsS5F3AndRequestsTheAddedAlarmsWithS5F5()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnAl", "formAL")
                    Try
                        Assert.False(Ctl(Of GroupBox)(f, "gbS5F1").Enabled)
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        cb.SelectedIndex = 1
                        Dim eng As String = sim.EngineOf(Sub() Assert.Contains("    ackc5 = 0", sim.LogOf(Sub() Click(f, "btnS5F3"))))
                        Assert.Contains("S5F3 ALED=1 alid=2 -> S5F4 ACKC5=0", eng)

                        Click(f, "btnReset")
                        Click(f, "btnAdd")
                        cb.SelectedIndex = 2
                        Click(f, "btnAdd")
                        Assert.Equal(2, Ctl(Of ListBox)(f, "lstAlid").Items.Count)
                        Assert.Contains("S5F5 send_wait() ei = 0", sim.LogOf(Sub() Click(f, "btnS5F5")))
                        Assert.Contains("S5F5 alid=[2,3]", sim.EngineLog())
                        Click(f, "btnReset")
                        Assert.Empty(Ctl(Of ListBox)(f, "lstAlid").Items)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub EquipmentNotifiesAnAlarmAndRepeatsS5F1OverTheAlarmsUntilStopped()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnAl", "formAL")
                    Try
                        Assert.False(Ctl(Of GroupBox)(f, "gbS5F5").Enabled)
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        Dim count As TextBox = Ctl(Of TextBox)(f, "txtS5F1Count")
                        cb.SelectedIndex = 2
                        Assert.Contains("S5F1 alid=3", sim.EngineOf(Sub() Click(f, "btnNAlarm")))
                        Assert.Equal("1", count.Text)

                        Dim cont As Button = Ctl(Of Button)(f, "btnContS5F1")
                        Dim eng As String = sim.EngineOf(Sub()
                                                              cont.PerformClick()
                                                              Assert.Equal("連続送信停止", cont.Text)
                                                              Assert.True(PumpUntil(Function() CInt(count.Text) >= 4, 5000))
                                                              cont.PerformClick()
                                                          End Sub)
                        Assert.Equal("連続送信開始", cont.Text)
                        Assert.Contains("S5F1 alid=1", eng)
                        Assert.Contains("S5F1 alid=2", eng)
                        Dim n As String = count.Text
                        Pump(500)
                        Assert.Equal(n, count.Text)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub
End Class
