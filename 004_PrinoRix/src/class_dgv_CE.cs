/*
 * Fills a grid with collection events and their linked reports. show_data fetches the CE ids,
 * counts how many rows the links need, sets up the grid through DshDgv, writes the rows and fits
 * the form. refresh_dgv clears and rewrites the rows from the id list fetched earlier.
 */
using System ;
using System.Windows.Forms;
using System.Drawing;
using ObdeLia ;
using DshDgvLib ;

namespace PrinoRix {
  class class_dgv_CE {
    const int CLM_NAME  = 1 ;
    const int CLM_ID    = 2 ;
    const int CLM_CEED  = 3 ;
    /// <summary>
    /// These column indexes match positions 4 and 5 of sdata, so continuation rows write into the
    /// same columns as the first row.
    /// </summary>
    const int CLM_ORDER = 4 ;
    const int CLM_REPORT= 5 ;
    
    uint[]   id_list ;
    string[] name_list ;

    Form caller = null ;
    Form f_dgv = null ;
    DataGridView dgv = null ;    
    int v_index = 0 ;
    
    int MAX_VISIBLE_ROW_COUNT = 40 ;
    int CHAR_SIZE = 8 ;
    int ROW_HEIGHT = 16 ;
    int N_CLM = 6 ;
    string[] header = new string[]{ "番号","名前","ID" , "CEED" , "順位" , "Link Report" };
    
    DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[]{
                               DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft ,
                               DataGridViewContentAlignment.MiddleRight , DataGridViewContentAlignment.MiddleCenter ,
                               DataGridViewContentAlignment.MiddleCenter , DataGridViewContentAlignment.MiddleLeft } ;

    int[] clm_size = { 5 , 28 , 6 , 6 , 6, 28 } ;       
                       
    int id_count = 0 ;
    DshCE ce_class = new DshCE() ;    
    DshDgv  class_dgv = new DshDgv() ;
    string title = "CE - 収集イベント一覧表" ;
                         
    public class_dgv_CE( Form caller , Form f_dgv , DataGridView dgv , int v_index)
    {
      this.caller = caller ;
      this.f_dgv = f_dgv ;
      this.dgv = dgv ;
      this.v_index = v_index ;
    }
    
    public void show_data()
    {
      f_dgv.Text = title ;
      
      get_id_list() ;
      int rows = id_count ;
      
      // Each CE takes one row plus one more for every linked report after the first. CEs with 0, 1
      // and 3 reports need 3 + 0 + 0 + 2 = 5 rows.
      if( id_count <= 0 ) rows = 1 ;
      else {
        for( int i=0 ; i<id_count ; i++ ) {
          ce_class = new DshCE( id_list[i] ) ;
          if( ce_class.rp_count > 1 )  rows += ( ce_class.rp_count-1) ;                              
          ce_class.Dispose() ;                
        }        
      }
      class_dgv.InitSet( dgv , N_CLM , rows , CHAR_SIZE , ROW_HEIGHT , MAX_VISIBLE_ROW_COUNT ) ;
      class_dgv.SetHeaderColumnSize( clm_size , header ) ;
      class_dgv.SetColumnAlignment( align_list ) ;
      class_dgv.SetColumnHeaderBackColor( formDgv.CLM_HEADER_BACK_COLOR ) ;
      class_dgv.SetColor( Color.White , Color.Black ) ;
      
      class_dgv.Draw() ;      
      
      disp_data() ;      
      class_dgv.SetColumnColor( 0 , formDgv.CLM0_BACK_COLOR , Color.Black ) ;
      
      adjust_form_size() ;            
    }
    
    private void disp_data()
    {
      if( id_count == 0 ) {        
         // Arguments are column then row, matching the later PutCellData calls.
         class_dgv.PutCellData( 0 , 0 , "---" ) ;               
         return ;
      }
      string[] sdata = new string[N_CLM] ;
      int row_index = 0 ;      
      for( int i=0 ; i<id_count ; i++ ) {
        ce_class = new DshCE( id_list[i] ) ;
        sdata[0] = (i+1).ToString() ;
        sdata[1] = ce_class.name ;
        sdata[2] = ce_class.ceid.ToString() ;
        if( ce_class.enabled ) sdata[3] = "o" ;
        else sdata[3] = "x" ;       
        int n = ce_class.rp_count ;
        // A CE with no linked report still gets its own row, with empty order and report cells.
        if( ce_class.rp_count == 0 ) {
          sdata[4] = "" ;
          sdata[5] = "" ;
          class_dgv.PutRowData( row_index , sdata) ; 
          row_index ++ ;                      
        }
        else {                                   
        
          for( int j=0 ; j<n ; j++ ) {            
            // The first report shares the CE's row. Later reports fill only the order and report
            // columns of the rows below, leaving number, name, ID and CEED blank.
            if( j == 0 ) {
              // The order column shows the 0-based position of the report in the CE's link list.
              sdata[4] =  j.ToString() ;              
              sdata[5] =  ce_class.rpname_list[j] ;              
              class_dgv.PutRowData( row_index , sdata) ; 
            }
            else {              
              class_dgv.PutCellData( CLM_ORDER , row_index , j.ToString() ) ;              
              class_dgv.PutCellData( CLM_REPORT ,row_index , ce_class.rpname_list[j] ) ;                            
            }              
            row_index ++ ;
          }  
        }      
        ce_class.Dispose() ;
        
      }
    }
       
    private void adjust_form_size()
    {                 
      class_dgv.AdjustFormSize( f_dgv , 2 , 0 ,true , false ) ;
    }    

    /// <summary>
    /// Arrays are rebuilt only when the count is positive; id_count alone decides how many entries
    /// disp_data reads.
    /// </summary>
    private int get_id_list()
    {            
      id_count = ce_class.get_id_count() ; 
           
      if( id_count > 0 ) {
        id_list = new uint[id_count] ;      
        name_list = new String[id_count] ;      
        ce_class.get_id_list( id_list , name_list , id_count ) ;
        
      }
      return id_count ;
    }    
   
  
    public void refresh_dgv()
    {      
      class_dgv.ClearAllData() ;
      disp_data() ;
    }
  }
}
