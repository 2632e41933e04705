/*
 * Fills a grid with one row per alarm. show_data fetches the alarm ids, sizes and styles the grid
 * through DshDgv, writes the rows, colours column 0 and fits the form to the grid. refresh_dgv
 * clears and rewrites the rows from the id list fetched earlier, so it needs show_data to have run
 * first.
 */
using System ;
using System.Windows.Forms;
using System.Drawing;
using ObdeLia ;
using DshDgvLib ;

namespace PrinoRix {
  class class_dgv_Alarm {
    const int CLM_NAME  = 1 ;
    const int CLM_ID    = 2 ;
    const int CLM_ALED  = 3 ;
    const int CLM_ALCD  = 4 ;
    const int CLM_ALTX  = 5 ;
    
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
    string[] header = new string[]{ "番号","名前","ID" , "ALED" , "ALCD" , "ALTX" };
    
    DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[]{
                               DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft ,
                               DataGridViewContentAlignment.MiddleRight , DataGridViewContentAlignment.MiddleCenter ,
                               DataGridViewContentAlignment.MiddleRight , DataGridViewContentAlignment.MiddleLeft } ;

    /// <summary>
    /// Column widths, paired by position with header and align_list; all three hold N_CLM entries.
    /// </summary>
    int[] clm_size = { 5 , 28 , 6 , 6 , 6 , 50 } ;       
                       
    int id_count = 0 ;
    DshAlarm al_class = new DshAlarm() ;    
    DshDgv  class_dgv = new DshDgv() ;
    string title = "Alarm - アラーム情報一覧表" ;
                         
    public class_dgv_Alarm( Form caller , Form f_dgv , DataGridView dgv , int v_index)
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
      // At least one row is created so the "---" placeholder has a cell when there are no alarms.
      if( id_count <= 0 ) rows = 1 ;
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
      // Releases the instance built at field setup before the loop starts replacing it with one
      // instance per alarm.
      al_class.Dispose() ;
      for( int i=0 ; i<id_count ; i++ ) {
        al_class = new DshAlarm( id_list[i] ) ;
        sdata[0] = (i+1).ToString() ;
        sdata[1] = al_class.name ;
        sdata[2] = al_class.alid.ToString() ;    
        // The ALED column shows "o" when the alarm is enabled and "x" otherwise.
        if( al_class.enabled ) {
          sdata[3] = "o" ;  
        }
        else {
          sdata[3] = "x" ;
        }        
        sdata[4] = al_class.alcd.ToString() ;
        sdata[5] = al_class.altx ;        
        class_dgv.PutRowData( row_index , sdata) ;        
        row_index ++ ;        
        al_class.Dispose() ;
        
      }
    }
       
    private void adjust_form_size()
    {                 
      class_dgv.AdjustFormSize( f_dgv , 2 , 0 ,true , false ) ;
    }    

    /// <summary>
    /// Arrays are rebuilt only when the count is positive. A zero count keeps the old arrays, but
    /// disp_data then reads none of them.
    /// </summary>
    private int get_id_list()
    {            
      id_count = al_class.get_id_count() ; 
           
      if( id_count > 0 ) {
        id_list = new uint[id_count] ;      
        name_list = new String[id_count] ;      
        al_class.get_id_list( id_list , name_list , id_count ) ;
        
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
