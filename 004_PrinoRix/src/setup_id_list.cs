/*
 * Fills DshIdList objects with the alarm or collection-event IDs and names defined for one
 * equipment, and copies a list's names into a combo box for selection.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    //
    // build alarm / event id lists and combo box items
    //
    internal class setup_id_list
    {
        public static int setup_al_list(int eqid, DshIdList id_list)
        {
            // The list is emptied first. If the library reports a zero or negative count, the list
            // stays empty and the method returns 0.
            id_list.init_list(0, 0, 0);
            ObdeLia.DshAlarm alarm = new ObdeLia.DshAlarm(eqid);
            int count = alarm.get_id_count();
            if (count <= 0) { alarm.Dispose(); return 0; }
            //
            id_list.init_list(count, 0, count);
            // The list is sized to count before the library writes into its ID and name arrays.
            // The method returns the list's own count after filling.
            alarm.get_id_list(id_list.id_list, id_list.name_list, count);
            alarm.Dispose();
            return id_list.get_id_count();
        }
        //
        public static int setup_ce_list(int eqid, DshIdList id_list)
        {
            id_list.init_list(0, 0, 0);
            ObdeLia.DshCE ce = new ObdeLia.DshCE(eqid);
            int count = ce.get_id_count();
            if (count <= 0) return 0;
            //
            id_list.init_list(count, 0, count);
            ce.get_id_list(id_list.id_list, id_list.name_list, count);
            return id_list.get_id_count();
        }
        //
        public static void setup_cb_items(ComboBox cb, DshIdList list)
        {
            // An empty list leaves the box with no items and shows placeholder text. Otherwise
            // every name is added and the first one is selected, which raises
            // SelectedIndexChanged.
            cb.Items.Clear();
            if (list.get_id_count() > 0)
            {
                for (int i = 0; i < list.get_id_count(); i++)
                {
                    cb.Items.Add(list.get_name(i));
                }
                cb.SelectedIndex = 0;
            }
            else
            {
                cb.Text = "(----)";
            }
        }
    }
}
