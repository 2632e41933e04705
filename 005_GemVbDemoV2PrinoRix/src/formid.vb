''' <summary>
''' Open windows, one slot per equipment (eqid 0 to 7); a slot is Nothing while its window is closed.
''' </summary>
Friend Class formid
    Public Shared fm As formMain
    Public Shared fLog As formLog

    Public Shared fAL(7) As formAL
    Public Shared fCE(7) As formCE
    Public Shared fRP(7) As formRP
    Public Shared fV(7) As formV
    Public Shared fEC(7) As formEC
    Public Shared fSV(7) As formSV
    Public Shared fDV(7) As formDV
    Public Shared fLIMIT(7) As formLIMIT
    Public Shared fTRACE(7) As formTRACE
    Public Shared fPP(7) As formPP
    Public Shared fFPP(7) As formFPP
    Public Shared fRCP(7) As formRCP
    Public Shared fCAR(7) As formCAR
    Public Shared fSUBST(7) As formSUBST
    Public Shared fCJ(7) As formCJ
    Public Shared fPRJ(7) As formPRJ
    Public Shared fSPOOL(7) As formSPOOL
    Public Shared fS10F1(7) As formS10F1

    Public Shared fS2F41(7) As formS2F41
    Public Shared fS2F49(7) As formS2F49

    Public Shared fS3F17(7) As formS3F17

    Public Shared fPORT(7) As formPort

    Public Shared fSendReq(7) As formSendReq
End Class
