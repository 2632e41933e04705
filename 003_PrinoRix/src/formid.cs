/*
 * Holds process-wide static references to forms: one formMain, one formLog, and a fixed array of
 * eight slots for every other form type, so any code can reach a form by its type and index.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    public class formid
    {
        public static formMain fm;
        public static formLog fLog;

        /// <summary>
        /// Each array is created once with eight elements, all null until code stores a form in
        /// them; indexes 0 to 7 are valid, and 8 throws IndexOutOfRangeException.
        /// </summary>
        public static formAL[] fAL = new formAL[8];
        public static formCE[] fCE = new formCE[8];
        public static formRP[] fRP = new formRP[8];
        public static formV[] fV = new formV[8];
        public static formEC[] fEC = new formEC[8];
        public static formSV[] fSV = new formSV[8];
        public static formDV[] fDV = new formDV[8];
        public static formLIMIT[] fLIMIT = new formLIMIT[8];
        public static formTRACE[] fTRACE = new formTRACE[8];
        public static formPP[] fPP = new formPP[8];
        public static formFPP[] fFPP = new formFPP[8];
        public static formRCP[] fRCP = new formRCP[8];
        public static formCAR[] fCAR = new formCAR[8];
        public static formSUBST[] fSUBST = new formSUBST[8];
        public static formCJ[] fCJ = new formCJ[8];
        public static formPRJ[] fPRJ = new formPRJ[8];
        public static formSPOOL[] fSPOOL = new formSPOOL[8];
        public static formS10F1[] fS10F1 = new formS10F1[8];

        public static formS2F41[] fS2F41 = new formS2F41[8];
        public static formS2F49[] fS2F49 = new formS2F49[8];

        public static formS3F17[] fS3F17 = new formS3F17[8];

        public static formPort[] fPORT = new formPort[8];

        /// <summary>
        /// As with the arrays above, a slot here stays null unless assigned, so callers should
        /// check it before use.
        /// </summary>
        public static formSendReq[] fSendReq = new formSendReq[8];

    }
}
