Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The object windows whose VB code was written for this simulator: formFPP (alloc, set), formSUBST
''' (location history), formCJ (job info), formCAR (slot map), formPP, formV, formSV; formPRJ, formRCP
''' and formTRACE with no ID selected, formPRJ's material count, formSPOOL's Set All.
''' </summary>
<Collection("engine")>
Public Class DataWindowTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    <Fact>
    Public Sub IdButtonsDoNothingWhileNoIdIsSelected()
        sim.Run(Sub()
                    sim.Side(1)
                    For Each w As String() In {({"btnPrj", "formPRJ", "btnSetInfo", "btnGetInfo", "btnDelIno"}),
                                               ({"btnRcp", "formRCP", "btnSetInfo", "btnGetInfo", "btnDelIno"}),
                                               ({"btnTrace", "formTRACE", "btnSet", "btnGet", "btnDel"})}
                        Dim f As Form = sim.Open(w(0), w(1))
                        Try
                            Dim ids As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                            ' formTRACE with no trace registered; the other two with a typed ID
                            While w(1) = "formTRACE" AndAlso ids.Items.Count > 0
                                Click(f, "btnDel")
                            End While
                            ids.SelectedIndex = -1
                            Assert.DoesNotContain(" ei", sim.LogOf(Sub()
                                                                       For i As Integer = 2 To 4
                                                                           Click(f, w(i))
                                                                       Next
                                                                   End Sub))
                        Finally
                            f.Close()
                        End Try
                    Next
                    sim.Restart(1)
                End Sub)
    End Sub

    <Fact>
    Public Sub SpoolSetAllSetsEachStreamInTheEngine()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnSpool", "formSPOOL")
                    Try
                        Click(f, "btnErase")
                        Click(f, "btnAdd")
                        Click(f, "btnAdd")
                        Click(f, "btnSetAll")
                        Click(f, "btnErase")
                        Assert.Contains(" f count = 2", sim.LogOf(Sub() Click(f, "btnGet")))
                    Finally
                        f.Close()
                        sim.Restart(1)
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub FppAllocatesTheTypedIdAndStoresTheTypedCommandCodes()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnFpp", "formFPP")
                    Try
                        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbId")
                        Dim before As Integer = cb.Items.Count
                        Answer(Sub() Click(f, "btnAlloc"), text:=Nothing)
                        Assert.Equal(before, cb.Items.Count)
                        Assert.Contains("  fpp_class.alloc_id() ei = 0", sim.LogOf(Sub() Answer(Sub() Click(f, "btnAlloc"), text:="FPP_T1")))
                        Assert.Equal("FPP_T1", cb.Text)

                        Ctl(Of TextBox)(f, "txtMdln").Text = "MDL_T"
                        Ctl(Of TextBox)(f, "txtSoftrev").Text = "9.9"
                        Ctl(Of TextBox)(f, "txtCcode_1").Text = "CC1"
                        Ctl(Of TextBox)(f, "txtPpara_1_1").Text = "first"
                        Ctl(Of TextBox)(f, "txtPpara_1_2").Text = "42"
                        Ctl(Of TextBox)(f, "txtCcode_2").Text = "CC2"
                        Ctl(Of TextBox)(f, "txtPpara_2_1").Text = "second"
                        Ctl(Of TextBox)(f, "txtPpara_2_2").Text = "third"
                        Ctl(Of TextBox)(f, "txtPpara_2_3").Text = "7"
                        Assert.Contains("  fpp_class.set()  ei=0", sim.LogOf(Sub() Click(f, "btnSetInfo")))
                        Dim log As String = sim.LogOf(Sub() Click(f, "btnGetInfo"))
                        Assert.Contains("  fpp_class.get() ei=0", log)
                        For Each v As String In {"MDL_T", "9.9", "CC1", "first", "42", "CC2", "second", "third", "7"}
                            Assert.Contains(v, log)
                        Next
                        Click(f, "btnDelIno")
                        Assert.DoesNotContain("FPP_T1", cb.Items.Cast(Of String)())
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub ProcessJobRefusesMoreMaterialsThanItsWindowLists()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnPrj", "formPRJ")
                    Try
                        Answer(Sub() Click(f, "btnAlloc"), text:="PRJ_T1")
                        Ctl(Of ComboBox)(f, "cbMF").SelectedIndex = 1
                        Ctl(Of TextBox)(f, "txtMidCount").Text = "26"
                        Assert.Contains(" !! material not set", sim.LogOf(Sub() Click(f, "btnSetInfo")))
                        Click(f, "btnDelIno")
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub SubstrateLocationHistoryIsAddedCountedAndReset()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnSubst", "formSUBST")
                    Try
                        Answer(Sub() Click(f, "btnAlloc"), text:="SUBST_T1")
                        Assert.Equal("SUBST_T1", Ctl(Of ComboBox)(f, "cbId").Text)
                        Click(f, "btnGetInfo")
                        Click(f, "btnResetLocHist")
                        Assert.Contains(" obj_info.hist_count = 0", sim.LogOf(Sub() Click(f, "btnGetHistCount")))

                        Ctl(Of ComboBox)(f, "cbHLocId").Text = "LOC_A"
                        Assert.Contains(" obj_info.add_hist() ei = 0", sim.LogOf(Sub() Click(f, "btnAddLocHist")))
                        Ctl(Of ComboBox)(f, "cbHLocId").Text = "LOC_B"
                        Click(f, "btnAddLocHist")
                        Assert.Contains(" obj_info.hist_count = 2", sim.LogOf(Sub() Click(f, "btnGetHistCount")))
                        Dim log As String = sim.LogOf(Sub() Click(f, "btnGetLocHist"))
                        Assert.Contains("LOC_A", log)
                        Assert.Contains("LOC_B", log)
                        Assert.Contains(Ctl(Of TextBox)(f, "txtTimeIn").Text, log)

                        Click(f, "btnResetLocHist")
                        Assert.Contains(" obj_info.hist_count = 0", sim.LogOf(Sub() Click(f, "btnGetHistCount")))
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub ControlJobStoresTheAttributesTypedInItsWindow()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnCj", "formCJ")
                    Try
                        Answer(Sub() Click(f, "btnAlloc"), text:="CJ_T1")
                        Assert.Equal("CJ_T1", Ctl(Of ComboBox)(f, "cbId").Text)
                        Ctl(Of TextBox)(f, "txtObjspec").Text = "OBJSPEC_T"
                        Ctl(Of ComboBox)(f, "cbCaridInput").Text = "CAR_IN_T"
                        Ctl(Of ComboBox)(f, "cbPrjidCurrent").Text = "PRJ_CUR_T"
                        Ctl(Of TextBox)(f, "txtCollect").Text = "DCP_T"
                        Ctl(Of ComboBox)(f, "cbCaridSrc").Text = "CAR_SRC_T"
                        Ctl(Of ComboBox)(f, "cbCaridDst").Text = "CAR_DST_T"
                        Ctl(Of ComboBox)(f, "cbPrjidProc").Text = "PRJ_PROC_T"
                        Ctl(Of TextBox)(f, "txtControlName").Text = "CTRL_T"
                        Ctl(Of TextBox)(f, "txtOutputVal").Text = "OUT_T"
                        Assert.Contains(" obj_info.set() ei=0", sim.LogOf(Sub() Click(f, "btnSetInfo")))
                        Dim log As String = sim.LogOf(Sub() Click(f, "btnGetInfo"))
                        Assert.Contains(" obj_info.get() ei=0", log)
                        For Each v As String In {"OBJSPEC_T", "CAR_IN_T", "PRJ_CUR_T", "DCP_T", "CAR_SRC_T", "CAR_DST_T", "PRJ_PROC_T", "CTRL_T", "OUT_T"}
                            Assert.Contains(v, log)
                        Next
                        Click(f, "btnDelIno")
                        ' with no job selected (an empty list), Get Info and Delete do nothing
                        Ctl(Of ComboBox)(f, "cbId").SelectedIndex = -1
                        Click(f, "btnGetInfo")
                        Click(f, "btnDelIno")
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub CarrierSlotMapTakesTheSlotBoxEditedAfterTheInfoWasSet()
        sim.Run(Sub()
                    sim.Side(1)
                    Dim f As Form = sim.Open("btnCar", "formCAR")
                    Try
                        Answer(Sub() Click(f, "btnAlloc"), text:="CAR_T1")
                        Assert.Contains(" obj_info.set() ei=0", sim.LogOf(Sub() Click(f, "btnSetInfo")))
                        [Get](Of TextBox())(f, "slot_text_blk")(0).Text = "7"
                        Ctl(Of TextBox)(f, "txtSlotPos").Text = "0"
                        Assert.Contains("  0. slotid = 7", sim.LogOf(Sub() Click(f, "btnSetSlotMap")))
                        Click(f, "btnDelIno")
                    Finally
                        f.Close()
                    End Try
                End Sub)
    End Sub
End Class
