/*
 * Writes a data item to the main form's log. disp_item_data copies size elements from unmanaged
 * memory into a managed array picked by the format code, labels the item with a type name, and
 * lists the values. The label line and the value text go out through formMain.fm.OutLog, followed
 * by an empty line.
 */
using System;
using ObdeLia;

namespace PrinoRix
{
   
  /// <summary>
  /// Utility Class ( disp_data_item ) to display a data item
  /// 
  /// The main Project must have formMain form with defined function OutLog
  ///   ex)    public void OutLog(string str)
  ///            {
  ///               textBox1.AppendText(str);  
  ///            }
  ///   
  /// </summary>
  public class disp_data_item
  {
    /// <summary>
    /// display format,size,data value
    /// </summary>
    /// <param name="dptr">pointer of data</param>
    /// <param name="format">value format</param>
    /// <param name="size">data count</param>
    public static void disp_item_data(IntPtr dptr, int format, int size)
    {
      string str = "";
      // A negative size becomes 0, so the array allocations do not throw and every loop is
      // skipped.
      if (size < 0) size = 0;
      // One array per element type is allocated; each format case uses only one of them.
      byte[] arry_byte = new byte[size];
      SByte[] arry_sbyte = new SByte[size];
      UInt16[] arry_uint16 = new UInt16[size];
      Int16[] arry_int16 = new Int16[size];
      UInt32[] arry_uint32 = new UInt32[size];
      Int32[] arry_int32 = new Int32[size];
      UInt64[] arry_uint64 = new UInt64[size];
      Int64[] arry_int64 = new Int64[size];
      Single[] arry_single = new Single[size];
      Double[] arry_double = new Double[size];
      Boolean[] arry_boolean = new Boolean[size];
      string svalue = "";
      string svalue2 = "    ";
      
      int loop_count = size  ; 
             
      // An unknown format matches no case, so the label is empty and the value text is only the
      // leading indent.
      switch (format)
      {
        case 8:  /*  0o10 */
          svalue = "B";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_byte, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_byte[i];
            svalue2 += " ";
            // A line break follows every 16th value. A size of 20 gives 16 values on the first
            // line and 4 on the next, and each new line starts with four spaces.
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                    
          break;
        case 41: /* 0o51 */
          svalue = "U1";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_byte, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_byte[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                    
          break; 
        case 25: /* 0o31 */
          svalue = "I1";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_byte, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_byte[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                    
          break;    
        case 42: /* 0o52 */
          svalue = "U2";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_int16, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_int16[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }       
          break;    
        case 26: /* 0o32 */
          svalue = "I2";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_int16, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_int16[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }       
          break;      
        case 44: /* 0o54 */
          svalue = "U4";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_int32, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_int32[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                                       
          break;        
        case 28: /* 0o34 */
          svalue = "I4";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_int32, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_int32[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                    
          break;      
        case 40: /* 0o50 */
          svalue = "U8";
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_int64, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_int64[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }         
          break;     
        case 24: /* 0o30 */
          svalue = "I8";         
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_int64, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_int64[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }         
          break;   
        case 36: /* 0o44 */
          svalue = "F4";         
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_single, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_single[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                              
          break;   
        case 32: /* 0o40 */
          svalue = "F8";         
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_double, 0, size);
          svalue2 = "";
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_double[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                                       
          break;       
        case 9: /* 0o11 */
          svalue = "BOOLEAN";                  
          // BOOLEAN items are copied and printed as raw byte values.
          System.Runtime.InteropServices.Marshal.Copy(dptr, arry_byte, 0, size);
          for( int i=0 ; i<loop_count ; i++ ) {
            svalue2 += arry_byte[i];
            svalue2 += " ";
            if( (i+1)%16 == 0 ) svalue2 += "\r\n    ";
          }                              
          break;                       
      }
      
      // PadRight(10) aligns the value marker: "U4" becomes "U4" followed by 8 spaces.
      str = "    " + svalue.PadRight(10) + "value : ";      

      OutLog(str) ;
      OutLog(svalue2) ;
      // The empty call writes a lone newline that separates one item from the next.
      OutLog("") ;      
    }   
    
    /// <summary>
    /// Appends a newline and writes through the static formMain.fm instance.
    /// </summary>
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
  }
}
