Imports System.Windows.Forms
Imports Xunit

''' <summary>The host's command windows: formS2F41, formS2F49, formS3F17 and the primary-message window formSendReq.</summary>
<Collection("engine")>
Public Class HostCommandTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    <Fact>
    Public Sub S2F41AndS2F49SendTheCommandWithTheChosenCarrierAndParameter()
        sim.Run(Sub()
                    sim.Side(0)
                    For Each w As String() In {({"btnS2F41", "formS2F41", "S2F41", "S2F42 HCACK=0"}), ({"btnS2F49", "formS2F49", "S2F49", "S2F50 HCACK=0"})}
                        Dim f As Form = sim.Open(w(0), w(1))
                        Try
                            Assert.Equal("CARID_00", Ctl(Of ComboBox)(f, "cbCarid").Text)
                            Ctl(Of ComboBox)(f, "cbCmd").SelectedIndex = 1
                            Ctl(Of ComboBox)(f, "cbPara").SelectedIndex = 2
                            Dim log As String = ""
                            Dim eng As String = sim.EngineOf(Sub() log = sim.LogOf(Sub() Click(f, "btnSend")))
                            Assert.Contains(w(2) & " send_wait() ei = 0", log)
                            Assert.Contains(w(2) & " ", eng)
                            Assert.Contains("PP-Start", eng)
                            Assert.Contains("CARID_00", eng)
                            Assert.Contains("param3", eng)
                            Assert.Contains(w(3), eng)
                        Finally
                            f.Close()
                        End Try
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub S2F41AndS2F49RefuseToSendWithoutACarrier()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim car As Form = sim.Open("btnCar", "formCAR")
                    Ctl(Of ComboBox)(car, "cbId").Text = "CARID_00"
                    Click(car, "btnDelIno")
                    car.Close()
                    Try
                        For Each w As String() In {({"btnS2F41", "formS2F41"}), ({"btnS2F49", "formS2F49"})}
                            Dim f As Form = sim.Open(w(0), w(1))
                            Dim eng As String = sim.EngineOf(Sub() Assert.Equal({"!! ｷｬﾘｱが登録されていません。"}, Answer(Sub() Click(f, "btnSend"))))
                            f.Close()
                            Assert.DoesNotContain("S2F", eng)
                        Next
                    Finally
                        sim.Restart(0)
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub S3F17SendsTheCarrierActionBuiltFromTheAddedAttributes()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnS3F17", "formS3F17")
                    Try
                        Assert.Contains(" !! no data setting", sim.LogOf(Sub() Click(f, "btnSend")))
                        Ctl(Of ComboBox)(f, "cbAction").SelectedIndex = 11
                        Ctl(Of ComboBox)(f, "cbAttrCount").SelectedIndex = 1
                        Click(f, "btnInit")
                        Ctl(Of ComboBox)(f, "cbAttrId").SelectedIndex = 2
                        Click(f, "btnAdd")
                        Ctl(Of ComboBox)(f, "cbAttrId").SelectedIndex = 6
                        Click(f, "btnAdd")
                        Assert.Contains("  !! all attr set already", sim.LogOf(Sub() Click(f, "btnAdd")))
                        Assert.Equal({"Capacity", "LocationID"}, Ctl(Of ListBox)(f, "lstAttr").Items.Cast(Of String)())

                        Dim log As String = ""
                        Dim eng As String = sim.EngineOf(Sub() log = sim.LogOf(Sub() Click(f, "btnSend")))
                        Assert.Contains("S3F17 send_wait() ei = 0", log)
                        Assert.Contains("S3F17 {carspec=""CARID_00"" ptn=1 caction=""ProceedWithCarrier""", eng)
                        Assert.Contains("cp_list=[{attr_index=2 cattrdata=25},{attr_index=6 cattrdata=""AtSource""}]", eng)
                        Assert.Contains("S3F18 CAACK=0", eng)

                        Ctl(Of ComboBox)(f, "cbInterval").SelectedIndex = 3
                        Click(f, "btnCont")
                        Assert.True(PumpUntil(Function() CInt(Ctl(Of TextBox)(f, "txtCount").Text) >= 2, 5000), "block mode sends again")
                        Click(f, "btnCont")
                        Assert.Empty(Ctl(Of ListBox)(f, "lstAttr").Items)

                        Ctl(Of ComboBox)(f, "cbAction").SelectedIndex = 5
                        Click(f, "btnInit")
                        Assert.Contains("caction=""CancelCarrierOut""", sim.EngineOf(Sub() Click(f, "btnSend")))

                        Click(f, "btnSetAll")
                        Assert.Equal(11, Ctl(Of ListBox)(f, "lstAttr").Items.Count)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub PrimaryMessageWindowSendsTheTypedMessageAndShowsTheReply()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnMsgSend", "formSendReq")
                    Try
                        Ctl(Of TextBox)(f, "txtStream").Text = "1"
                        Ctl(Of TextBox)(f, "txtFunction").Text = "1"
                        Ctl(Of CheckBox)(f, "chkWbit").Checked = True
                        Ctl(Of TextBox)(f, "txtData").Text = "HELLO"
                        Dim log As String = ""
                        Dim eng As String = sim.EngineOf(Sub() log = sim.LogOf(Sub() Click(f, "btnSend")))
                        Assert.Contains("  S1F1 W=1 send", log)
                        Assert.Contains("GemSendPrimary() send_wait ei = 0", log)
                        Assert.Contains("  reply S1F2", log)
                        Assert.Contains("S1F1 W=1", eng)
                        Assert.Contains("HELLO", eng)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub
End Class
