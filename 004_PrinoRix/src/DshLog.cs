/*
 * Forwards log text to a window: init_log stores the target handle, and log copies each string
 * into unmanaged ANSI memory, sends it to that handle and frees it. When dbg is 0, nothing is
 * sent.
 */
using System;
using ObdeLia ;

namespace PrinoRix
{
  public class DshLog
  {   
    static private Object syncObject = new Object() ;
    public static int dbg = 1 ;
    public static int dbg_N = 0 ;      
    
    private static IntPtr h;
        
    /// <summary>
    /// Set the handle of the window that receives log messages
    /// </summary>    
    public static void init_log(IntPtr logform_handle) {
      h = logform_handle;
    }
    
    public static void log(string str)
    {
      if(dbg==0)return ;
      
      try {
     
        IntPtr mptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str);
        dsh_lib.SendMessage(h, 0x0BB9, mptr, 0);
        // The buffer is freed as soon as SendMessage returns.
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(mptr);        
      }
      finally { }   
          
    }
  }  
}
