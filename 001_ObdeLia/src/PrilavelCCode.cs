using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    //cCode format typedef
    // #define ASCII  A(0x10)  ['A']   0x41        ///*string -- just like char**, end x00*/
    // #define BOOLEAN Bool(0x20)  ['Bo']  0x426f  ///*1bit, RU, 01100101*/
    // #define ALPHA   Char(0x21)  ['Ch']  0x4368  ///*8bits*/
    // #define BYTE    I1(0x30)    ['I1']  0x4931  ///*8 bits*/
    // #define SHORT   I2(0x31)    ['I2']  0x4932  ///*16 bits*/
    // #define LONG    I4(0x32)    ['I4']  0x4934  ///*32 bits*/
    // #define FLOAT   F4(0x40)    ['F4']  0x4634  ///*32 bits*/
    // #define DOUBLE  F8(0x41)    ['F8']  0x4638  ///*64 bits*/
    // #define UBYTE   U1(0x50)    ['U1']  0x5531  ///*8 bits*/
    // #define UINTEGER U2(0x51)   ['U2']  0x5532  ///*16 bits*/
    // #define ULONG   U4(0x52)    ['U4']  0x5534  ///*32 bits*/
    // #define BINARY  B(0x60)     ['B']   0x42    ///*1 byte*/
    // #define LIST    L(0x00)     ['L']   0x4c    ///*0,"Byte sentence is composed of a lot of attr. is repeated."*/
    // #define Formatless           (0xFFFFFFFF)   ///*Failure of parsing*/
    public class PrilavelCCode : IDisposable
    {
        /// <summary>
        /// para_list holds para_count values; ccode is a native buffer owned by this object, and
        /// a_ccode is set only for text codes, format 16.
        /// </summary>
        public int para_count = 0;
        public PrilavelPPara[] para_list;
        public int ccode_format;
        public int ccode_size;
        public IntPtr ccode = IntPtr.Zero;
        public string a_ccode = "";  // use string to make it easy to access

        private bool disposed = false;

        public PrilavelCCode()
        {
            this.new_up();
            ccode_format = 16;
        }


        /// <summary>
        /// Format 16 is text; the size is the character count, and the ANSI buffer adds a
        /// terminating zero.
        /// </summary>
        public PrilavelCCode(string ccode)
        {
            this.new_up();
            ccode_format = 16;
            ccode_size = ccode.Length;
            this.a_ccode = ccode;
            this.ccode = Marshal.StringToCoTaskMemAnsi(ccode);
        }

        public PrilavelCCode(int format, int size, IntPtr ccode)
        {
            this.new_up();
            ccode_format = format;
            ccode_size = size;

            // The buffer size is the item width times the count, for example 4 times 3 items gives
            // 12 bytes, plus one extra byte that is left uninitialised.
            int mem_size = HSMS.D_GetItemCodeSize(format) * size;

            this.ccode = Marshal.AllocCoTaskMem(mem_size + 1);
            byte[] tmp = new byte[mem_size];
            Marshal.Copy(ccode, tmp, 0, mem_size);
            Marshal.Copy(tmp, 0, this.ccode, mem_size);
        }

        ~PrilavelCCode()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(180, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                if (this.ccode != IntPtr.Zero) Marshal.FreeCoTaskMem(this.ccode);
                for (int i = 0; i < para_count; ++i) para_list[i].Dispose();
                para_count = 0;

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(180, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(180, 1);
        }

        /// <summary>
        /// The native buffer is freed and the pointer set to zero, so a later free or Dispose does
        /// not free it twice; the object returns to an empty text code.
        /// </summary>
        public void free()
        {
            if (this.ccode != IntPtr.Zero)
            {
                Marshal.FreeCoTaskMem(this.ccode);
                this.ccode = IntPtr.Zero;
            }

            for (int i = 0; i < para_count; ++i) para_list[i].clear();
            para_count = 0;
            Array.Resize<PrilavelPPara>(ref para_list, para_count);
            ccode_format = 16;
            ccode_size = 0;
            this.a_ccode = "";
        }

        public void clear()
        {
            this.free();
        }     

        /// <summary>
        /// A new parameter is created that holds its own copy of the data; the caller's parameter
        /// is not freed and still belongs to the caller.
        /// </summary>
        public void add_para(PrilavelPPara para)
        {                //without memory free
            Array.Resize<PrilavelPPara>(ref para_list, para_count + 1);
            para_list[para_count] = new PrilavelPPara();
            para.copy(ref para_list[para_count++]);
        }

        public void add_para(int format, int size, IntPtr ptr)
        {
            Array.Resize<PrilavelPPara>(ref para_list, para_count + 1);
            para_list[para_count++] = new PrilavelPPara(format, size, ptr);
        }

        public void add_para(string para)
        {
            // The temporary ANSI buffer can be freed right after the call because the new
            // parameter copies the data while it is being built.
            IntPtr ptr = Marshal.StringToCoTaskMemAnsi(para);
            this.add_para(16, DshLib.GetStrByteLength(para), ptr);
            Marshal.FreeCoTaskMem(ptr);
        }

        public void copy(ref PrilavelCCode dst)
        {          //only set
            dst.clear();
            dst.ccode_format = this.ccode_format;
            dst.ccode_size = this.ccode_size;
            // a_ccode is copied only for text codes; for any other format the cleared destination
            // keeps an empty string.
            if (this.ccode_format == 16)
                dst.a_ccode = this.a_ccode;
            dst.ccode = DshLib.PtrToFormatData(this.ccode, this.ccode_format, this.ccode_size);
            for (int i = 0; i < para_count; ++i)
            {
                dst.add_para(this.para_list[i]);
            }
        }
    }
}
