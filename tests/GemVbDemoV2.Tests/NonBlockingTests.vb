Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Sends with formMain's send mode on non-blocking: the replies come through the windows' Shared callbacks.
''' </summary>
<Collection("engine")>
Public Class NonBlockingTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    <Fact>
    Public Sub CallbacksReportTheReplies()
        sim.Run(Sub()
                    sim.Side(0)
                    sim.NonBlocking(Sub()
                                        For Each w As String() In {
                                            ({"btnS2F41", "formS2F41", "btnSend", "! s2f41_info.send_S2f41 end_status = 0"}),
                                            ({"btnS2F49", "formS2F49", "btnSend", "! s2f49_info.send_s2f49 end_status = 0"}),
                                            ({"btnAl", "formAL", "btnS5F3", "    upara = 503"}),
                                            ({"btnMsgSend", "formSendReq", "btnSend", "! send primary callback() end_status = 0"})}
                                            Dim f As Form = sim.Open(w(0), w(1))
                                            Try
                                                Click(f, w(2))
                                                Assert.True(PumpUntil(Function() sim.LogText().Contains(w(3)), 3000), w(1))
                                            Finally
                                                f.Close()
                                            End Try
                                        Next
                                    End Sub)
                End Sub)
    End Sub

    <Fact>
    Public Sub S3F17RepeatsWhileEachReplyArrivesUntilStopped()
        sim.Run(Sub()
                    sim.Side(0)
                    Dim f As Form = sim.Open("btnS3F17", "formS3F17")
                    Try
                        Click(f, "btnInit")
                        Ctl(Of ComboBox)(f, "cbInterval").SelectedIndex = 0
                        Dim count As TextBox = Ctl(Of TextBox)(f, "txtCount")
                        Dim cont As Button = Ctl(Of Button)(f, "btnCont")
                        sim.NonBlocking(Sub()
                                            cont.PerformClick()
                                            Assert.Equal("S3F17送信停止", cont.Text)
                                            Assert.True(PumpUntil(Function() CInt(count.Text) >= 3, 5000))
                                            cont.PerformClick()
                                        End Sub)
                        Assert.Equal("S3F17連続送信", cont.Text)
                        Pump(300)
                        Dim n As String = count.Text
                        Pump(300)
                        Assert.Equal(n, count.Text)
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

End Class
