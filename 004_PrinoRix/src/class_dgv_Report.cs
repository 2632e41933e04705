/*
 * Fills a grid with reports and their linked variables. show_data fetches the report ids, counts
 * the rows the links need, sets up the grid through DshDgv, writes the rows and fits the form.
 * refresh_dgv clears and rewrites the rows from the id list fetched earlier, so show_data must run
 * first.
 */
using System ;
using System.Windows.Forms;
using System.Drawing;
using ObdeLia ;
using DshDgvLib ;

namespace PrinoRix {
  class class_dgv_Report {
    const int CLM_NAME  = 1 ;
    const int CLM_ID    = 2 ;
    /// <summary>
    /// These indexes match positions 3 to 5 of sdata, so continuation rows land in the same columns
    /// as the first row.
    /// </summary>
    const int CLM_ORDER = 3 ;
    const int CLM_VNAME  = 4 ;
    const int CLM_VID  = 5 ;
    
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
    string[] header = new string[]{ "番号","名前","ID" , "順位" , "Link VName" , "VID" };
    
    DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[]{
                               DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft ,
                               DataGridViewContentAlignment.MiddleRight , DataGridViewContentAlignment.MiddleCenter ,
                               DataGridViewContentAlignment.MiddleLeft ,DataGridViewContentAlignment.MiddleRight  } ;

    int[] clm_size = { 5 , 28 , 6 , 6 , 28, 6 } ;       
                       
    int id_count = 0 ;
    DshReport rp_class = new DshReport() ;    
    DshDgv  class_dgv = new DshDgv() ;
    string title = "Report - レポート情報一覧表" ;
                         
    public class_dgv_Report( Form caller , Form f_dgv , DataGridView dgv , int v_index)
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
      
      // Each report takes one row plus one for every linked variable after the first. Two reports
      // with 2 and 0 variables need 2 + 1 + 0 = 3 rows; with no reports, one row holds the
      // placeholder.
      if( id_count <= 0 ) rows = 1 ;
      else {
        for( int i=0 ; i<id_count ; i++ ) {
          rp_class = new DshReport( id_list[i] ) ;
          if( rp_class.v_count > 1 )  rows += ( rp_class.v_count -1) ;                              
          rp_class.Dispose() ;                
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
         class_dgv.PutCellData( 0 , 0 , "---" ) ;               
         return ;
      }
      string[] sdata = new string[N_CLM] ;
      int row_index = 0 ;      
      for( int i=0 ; i<id_count ; i++ ) {
        rp_class= new DshReport( id_list[i] ) ;
        sdata[0] = (i+1).ToString() ;
        sdata[1] = rp_class.name ;
        sdata[2] = rp_class.rpid.ToString() ;  
             
        int n = rp_class.v_count ;         
        // A report with no variables still gets a row, with its order, name and VID cells emptied.
        if( rp_class.v_count == 0 ) {
          sdata[3] = "" ;
          sdata[4] = "" ;
          sdata[5] = "" ;
          class_dgv.PutRowData( row_index , sdata) ; 
          row_index ++ ;                      
        }
        else {                                   
        
          for( int j=0 ; j<n ; j++ ) {            
            // The first variable shares the report's row. Later variables fill only the order,
            // name and VID columns of the following rows.
            if( j == 0 ) {
              // The order column shows the 0-based position of the variable within the report.
              sdata[3] =  j.ToString() ;              
              sdata[4] =  rp_class.vname_list[j] ;              
              sdata[5] =  rp_class.vid_list[j].ToString() ;   
              class_dgv.PutRowData( row_index , sdata) ; 
            }
            else {              
              class_dgv.PutCellData( CLM_ORDER , row_index , j.ToString() ) ;              
              class_dgv.PutCellData( CLM_VNAME ,row_index , rp_class.vname_list[j] ) ;   
              class_dgv.PutCellData( CLM_VID ,row_index , rp_class.vid_list[j].ToString() ) ;                   
            }              
            row_index ++ ;
          }  
        }              
        // Each report object is disposed once its row data has been copied into the grid.
        rp_class.Dispose() ;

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
      id_count = rp_class.get_id_count() ; 
           
      if( id_count > 0 ) {
        id_list = new uint[id_count] ;      
        name_list = new String[id_count] ;      
        rp_class.get_id_list( id_list , name_list , id_count ) ;
        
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
