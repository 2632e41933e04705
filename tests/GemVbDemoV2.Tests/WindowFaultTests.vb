Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Window jobs run from the program's start: the step-by-step S2F35, formV's array sizes, formSV's
''' values of another format, formPort's S3F27, formAL's grid window, the values S2F13 got, formRP's
''' step-by-step S2F33, formCE's S6F11 from equipment 1.
''' </summary>
<Collection("engine")>
Public Class WindowFaultTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    Private Shared Sub Pick(f As Form, combo As String, text As String)
        Dim cb As ComboBox = Ctl(Of ComboBox)(f, combo)
        cb.SelectedIndex = cb.Items.IndexOf(text)
        Assert.True(cb.SelectedIndex >= 0, combo & ": " & text)
    End Sub

    <Fact>
    Public Sub EventLinkS2F35IsBuiltStepByStepSentAndStored()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnCe", "formCE")
                    Try
                        Ctl(Of TextBox)(f, "txtCount").Text = "2"
                        Click(f, "btnInit")
                        For Each link As String() In {({"ReadyToLoad", "LoadPortReport"}), ({"ProcessStart", "WaferReport"})}
                            Pick(f, "cbId", link(0))
                            Ctl(Of TextBox)(f, "txtRpidCount").Text = "1"
                            Click(f, "btnInitLink")
                            Pick(f, "cbRpId", link(1))
                            Click(f, "btnAddRpid")
                        Next
                        Dim log As String = Nothing
                        Dim eng As String = sim.EngineOf(Sub() log = sim.LogOf(Sub() Click(f, "btnS2F35")))
                        Assert.Contains("  S2F35 send_wait() ei = 0", log)
                        Assert.Equal(2, Regex.Matches(log, "ce_obj\.set_rp_link\(\) ei=0").Count)
                        Assert.Contains("S2F35 {count=2 ce_list=[{ceid=15600 count=1 rpid_list=[10]},{ceid=15824 count=1 rpid_list=[50]}]}", eng)

                        Ctl(Of TextBox)(f, "txtCount").Text = "1"
                        Click(f, "btnInit")
                        Pick(f, "cbId", "SpoolEnd")
                        Ctl(Of TextBox)(f, "txtRpidCount").Text = "0"
                        Click(f, "btnInitLink")
                        Assert.Contains("S2F35 {count=1 ce_list=[{ceid=999 count=0 rpid_list=[]}]}", sim.EngineOf(Sub() Click(f, "btnS2F35")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub ReportLinkS2F33TakesEachReportsSelectedRpidAndItsVids()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnRp", "formRP")
                    Try
                        Ctl(Of TextBox)(f, "txtCount").Text = "2"
                        Ctl(Of TextBox)(f, "txtVidCount").Text = "1"
                        For Each link As String() In {({"ControlReport", "WaferID"}), ({"AccessReport", "ProcessTime"})}
                            Pick(f, "cbId", link(0))
                            If link(0) = "ControlReport" Then Click(f, "btnInit")
                            Click(f, "btnInitLink")
                            Pick(f, "cbVid", link(1))
                            Click(f, "btnAddVid")
                        Next
                        Assert.Contains("S2F33 {count=2 rp_list=[{rpid=1 count=1 vid_list=[9001]},{rpid=30 count=1 vid_list=[9002]}]}",
                                        sim.EngineOf(Sub() Click(f, "btnS2F33")))
                        Ctl(Of ComboBox)(f, "cbId").SelectedIndex = -1
                        Assert.DoesNotContain("S6F19", sim.EngineOf(Sub() Click(f, "btnS6F19")))
                    Finally
                        f.Close()
                        sim.Restart(0)
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub EventNoticeOfEquipment1NamesTheCeOfItsOwnEquipment()
        sim.Run(Sub()
                    sim.Side(1, 1)
                    Dim f As Form = sim.Open("btnCe", "formCE")
                    Try
                        Pick(f, "cbId", "ReadyToLoad")
                        Dim n As Integer = sim.LogText().Length
                        Click(f, "btnNEvent")
                        Assert.True(PumpUntil(Function() sim.LogText().Substring(n).Contains("S6F11 send_wait() ceid =15600  ReadyToLoad"), 5000))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub VariableArraySizeButtonsResizeTo100AndToZero()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnV", "formV")
                    Try
                        Pick(f, "cbId", "SpoolTotal")
                        Click(f, "btnChangeSize")
                        Assert.Contains("    size    = 100", sim.LogOf(Sub() Click(f, "btnGetArraySize")))
                        Click(f, "btnChangeSizeZero")
                        Assert.Contains("    size    = 0", sim.LogOf(Sub() Click(f, "btnGetArraySize")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub StatusVariableOfFormatF8IsSetAndReadBack()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnSv", "formSV")
                    Try
                        Pick(f, "cbId", "LimitValue")
                        For Each value As String In {"1.5", "2", "0"}
                            Ctl(Of TextBox)(f, "txtVal").Text = value
                            Assert.Contains("  set OK", sim.LogOf(Sub() Click(f, "btnSetVal")))
                            Assert.Contains("    value   = " & value, sim.LogOf(Sub() Click(f, "btnGetVal")))
                        Next
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub PortAccessS3F27CarriesTheListedPort()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnPort", "formPort")
                    Try
                        Click(f, "btnInitA")
                        Pick(f, "cbPortA", "Port-2")
                        Click(f, "btnAddPort")
                        Assert.Contains("port_count=1 port_list=[2]} -> S3F28", sim.EngineOf(Sub() Click(f, "btnSendA")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub AlarmGridWindowOpensAndOpensAgainAfterClosing()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnAl", "formAL")
                    Try
                        Dim show As Button = Ctl(Of Button)(f, "btnShowDgv")
                        For i As Integer = 1 To 2
                            show.PerformClick()
                            Dim g As Form = Win("formDgv")
                            Assert.NotNull(g)
                            Assert.Equal("Alarm - アラーム情報一覧表", g.Text)
                            Assert.False(show.Enabled)
                            g.Close()
                            Assert.True(show.Enabled)
                        Next
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub EquipmentConstantS2F13ShowsTheValuesItGot()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnEc", "formEC")
                    Try
                        Pick(f, "cbId", "LinkTestTime")
                        Click(f, "btnAdd")
                        Dim n As Integer = sim.LogText().Length
                        Click(f, "btnS2F13")
                        Assert.True(PumpUntil(Function() sim.LogText().Substring(n).Contains(" v value= "), 3000), sim.LogText().Substring(n))
                        Dim log As String = sim.LogText().Substring(n)
                        Assert.Contains("----- EC value list -----", log)
                        Assert.Contains(" 0. id = 11", log)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub
End Class
