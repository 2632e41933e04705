/*
 * Handles S6F11 event reports for one equipment id. S6F11_Process first sorts the event's CEID
 * into a trigger code through three WP_MSG scans. For the CEIDs it knows, it then pulls chosen
 * variable values out of the report tree and stores them through DshV and DshWpInfo. The scan
 * helpers search that tree depth-first (event, its reports, each report's variables, nested lists)
 * and stop at the first VID match. The trigger code lives in a static field that each call resets
 * and returns.
 */
using System;
using ObdeLia ;

namespace PrinoRix
{
	class CE_proc
	{
    const int PT_1 = 1 ;
    const int PT_2 = 2 ;

    /// <summary>
    /// Trigger code of the event being handled. Every call shares it; S6F11_Process resets it at
    /// the start and returns it at the end.
    /// </summary>
    static int trig_request = 0 ;

    private static void OutLog(string str) {
      PrinoRix.DshLog.log(str+"\n") ;      
    }
    
    public static int S6F11_Process(int eqid, ref PrilavelCeContent info)
    {
      trig_request = 0 ;
      // The checks run in order and the first hit wins: a CEID that both the load and process
      // scans accept yields PT_1. If no scan accepts it, the result stays 0.
      if( WP_MSG.scan_ce_for_load( info.ceid) == 1 ) {
          trig_request = PT_1 ;
      }
      else if( WP_MSG.scan_ce_for_proc( info.ceid) == 1 ) {
          trig_request = PT_2 ;
      }      
      else if( WP_MSG.scan_ce_for_unload( info.ceid) == 1 ) {
          trig_request = DshWpInfo.ATTR_UNLOAD ;
      }      
           
      int ei ;
      DshCE dce = new DshCE( eqid , info.ceid ) ;
      
      uint tv_vid ;
      DshV v ;    
      string sv ;  
      
      switch( info.ceid )
      {
        case  100:
        
          tv_vid = 8194 ;
          // Finds VID 8194 anywhere in this event's reports and writes its value into the matching
          // DshV; the result is not checked.
          ei = scan_ce_link( eqid , ref info , tv_vid ) ;
        break ;
        
        // LPrtS                                 
        // ロードポート状態変更レポート 256        
        
        case  2200:                 
        
          tv_vid = 256 ;
          ei = scan_ce_link( eqid , ref info , tv_vid ) ;
        break ;
                  
        // E30 PortGroup
        // CE_LOAD_REQUEST
        
        case 15792:

             // A nonzero result means at least one of the seven load-port variables was missing
             // from this report.
             ei = RP_LoadPortProc( eqid , ref info ) ;
             if( ei != 0 ) {
               OutLog("  ????????????? RpPortProc() ei="+ei.ToString()) ;
             }
             break ;
                        
        
        // E30 PortGroup
        // CE_UNLOAD_REQUEST        
        
        case 15793:   
        
             ei = RP_LoadPortProc( eqid , ref info ) ;
             break ;                        
               
        // E30 PortGroup
        // CE_READY_TO_LOAD
               
        case 15794:
        
             ei = RP_LoadPortProc( eqid , ref info ) ;
             if( ei != 0 )  OutLog("**** CE_LoadWaitingForHost Rp_LoadPortProc() error ei="+ei.ToString()  ) ;
             // Runs only for events that one of the scans classified: reads the carrier id through
             // DshV and hands it to DshWpInfo.set_carid.
             if( trig_request != 0 ) {             
               v = new DshV( eqid , DshSVID.CARRIERID ) ;
               sv = System.Runtime.InteropServices.Marshal.PtrToStringAnsi( v.value ) ;                                          
               DshWpInfo.set_carid(sv);             
             }             
             break ;  
        
        // E30 PortGroup
        // CE_LOAD_WAITING_FOR_HOST

        case 15795 :     
        
             ei = RP_LoadPortProc( eqid , ref info ) ;
             if( trig_request != 0 ) {             
               v = new DshV( eqid , DshSVID.CARRIERID ) ;
               sv = System.Runtime.InteropServices.Marshal.PtrToStringAnsi( v.value ) ;                                          
               DshWpInfo.set_carid(sv);                 
               if( trig_request!= 0 ) { 
                 DshCar dcar = new DshCar( sv) ;
                 // An invalid carrier object leaves the switch at once; a valid one is disposed
                 // right after the check.
                 if( dcar.valid == false ) break ;
                 dcar.Dispose() ;
               }
             }             
             break ;

        // E30 PortGroup
        // CE_LOAD_IN_PROGRESS

        case 15796 :

             ei = RP_LoadPortProc( eqid , ref info ) ;
             break ;
      }       
      return trig_request ;
    }
    
    /// <summary>
    /// Returns 0 as soon as any report of the event holds vid, and -1 when there are no reports or
    /// none holds it.
    /// </summary>
    private static int scan_ce_link( int eqid , ref PrilavelCeContent info , uint vid )
    {
      if( info.count == 0 ) return -1 ;
      for( int i=0 ; i < info.count ; i++ ) {
        int ei = scan_rp_link( eqid , ref info.rp_list[i] , vid ) ;
        if( ei == 0 ) {
           return 0 ;
        } 
      }
      return -1 ;
    }
    
    /// <summary>
    /// Same search one level down, over a report's variables in order.
    /// </summary>
    private static int scan_rp_link( int eqid , ref PrilavelRpContent rinfo , uint vid )
    {
      if( rinfo.count == 0 ) return -1 ;
      for( int i=0 ; i < rinfo.count ; i++ ) {
         int ei = scan_set_v( eqid , ref rinfo.v_list[i] , vid ) ;         
         if( ei == 0 ) return 0 ;
      }
      return -1 ;
    }
    
    /// <summary>
    /// A variable whose vid matches is written into the DshV for that VID and returns 0, whatever
    /// set_value reports. Format 0 is treated as a list: value points to an array of size pointers,
    /// each to a nested PrilavelV_Value that is searched recursively. For a list [A, [B, C]] with C
    /// the target, A fails, the inner list is entered, B fails and C matches.
    /// </summary>
    private static int scan_set_v( int eqid , ref PrilavelV_Value vinfo , uint vid )
    {
      DshV v ;
      int ei ;
      if( vinfo.vid == vid ) {
        v = new DshV( eqid , vid ) ;
        ei = v.set_value( vinfo.value ) ;
        return 0 ;
      }
      if( vinfo.format == 0 ) {
        int count = vinfo.size  ;
        // An empty list holds nothing to search, so it returns -1 and the search goes on.
        if( count == 0 ) return -1 ;
        IntPtr[] ptr = new IntPtr[count] ;
        System.Runtime.InteropServices.Marshal.Copy( vinfo.value , ptr , 0 , count ) ;
        for( int i=0 ; i < count ; i++ ) {
          // PtrToStructure copies each element into a managed struct, so the ref passed on refers
          // to that copy.
          PrilavelV_Value v_val = (PrilavelV_Value)System.Runtime.InteropServices.Marshal.PtrToStructure( ptr[i] , typeof(PrilavelV_Value) ) ;
          ei = scan_set_v( eqid , ref v_val , vid ) ;
          if( ei == 0 ) return 0 ;
        }
      }
      return -1 ;
    }
            
    /// <summary>
    /// Looks up seven variables one after another and stores each found value in DshWpInfo. A
    /// missing one sets result to -1 but does not stop the rest. With only PORTID absent, the other
    /// six are still updated and -1 is returned.
    /// </summary>
    private static int RP_LoadPortProc(int eqid, ref PrilavelCeContent info )
    {       
      uint tv_vid ;
      int ei ;
      int result = 0 ;
      // One DshV is reused; set_id switches it to each VID before its format and value are read.
      DshV v = new DshV( eqid ) ;                
                  
      tv_vid = DshSVID.TRANSFERSTATUS ; // TransferStatus
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;                
        DshWpInfo.v_transfer_status = DshLib.DshPtrFmtDataInt( v.format , v.value ) ;              
      }
      else result = -1 ;
      
      tv_vid = DshSVID.PORTID ; // PortID
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;
        int port = DshLib.DshPtrFmtDataInt( v.format , v.value ) ;      
        DshWpInfo.set_port( port ) ;   
      }  
      else result = -1 ;   
      
      tv_vid = DshSVID.CARRIERID ; // CarrierID
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;
        OutLog( "  S6F11 SV_LoadCarId = "+System.Runtime.InteropServices.Marshal.PtrToStringAnsi( v.value ) ) ;
        DshWpInfo.v_carid = System.Runtime.InteropServices.Marshal.PtrToStringAnsi( v.value ) ;
      }  
      else result = -1 ;     
      tv_vid = DshSVID.CARIDSTATUS ; // Load Carrier ID Status
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;
        DshWpInfo.v_load_carid_status = DshLib.DshPtrFmtDataInt( v.format , v.value ) ;          
      }  
      else result = -1 ;
      tv_vid = DshSVID.SLOTMAPSTATUS ; // Slotmap Status
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;
        DshWpInfo.v_slotmap_status = DshLib.DshPtrFmtDataInt( v.format , v.value ) ;                               
      }  
      else result = -1 ;
      tv_vid = DshSVID.PORTASSOCIATION ; // Association Status
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;
        DshWpInfo.v_association_status = DshLib.DshPtrFmtDataInt( v.format , v.value ) ;            
      }  
      else result = -1 ;      
      tv_vid = DshSVID.CARACCESSINGSTATUS ; // Carrier Handling Status
      ei = scan_ce_link( eqid , ref info , tv_vid ) ;
      if( ei == 0 ) {
        v.set_id( tv_vid ) ;
        DshWpInfo.v_access_status = DshLib.DshPtrFmtDataInt( v.format , v.value ) ;                    
      }  
      else result = -1 ;
      return result ;
    }  /* RP_LoadPortProc() */
  }
}
