/*
 * Logs recipe data: a recipe with its attributes, name actions and renames, a retrieve request,
 * S15 replies, and the S15F18 reply with its sections. disp_attr_list prints any DshObjPara
 * attribute list and is used for each section. Parameter values are formatted by
 * DshLib.DshPtrToFmtDataString from value, format and size. Every block ends with a blank line.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_rcp_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Prints the recipe's ID, name, body and state, then each attribute by name and formatted
        /// value up to attr_count.
        /// </summary>
        static public void disp_DshRecipe(DshRecipe info)
        {    
            OutLog("----- Class DshRecipe - recipe_info() -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    name      = " + info.name);
            OutLog("    rcpbody   = " + info.rcpbody);
            OutLog("    state     = " + info.state.ToString());
            OutLog("    attr_count= " + info.attr_count.ToString());
            for(int i = 0; i < info.attr_count; i++)
            {
                OutLog("     " + i.ToString() + ". attr name  = " + info.attr_list[i].name);
                string str;
                str = DshLib.DshPtrToFmtDataString(info.attr_list[i].value, info.attr_list[i].format, info.attr_list[i].size);
                OutLog("        attr value = " + str);
            }
            OutLog("");
        }

        static public void disp_DshRecipeNameAction(DshRecipeNameAction info)
        {
            OutLog("----- Class DshRecipenameAction -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    cmd       = " + info.cmd.ToString());
            OutLog("");
        }

        /// <summary>
        /// Uses the same heading text as disp_DshRecipeNameAction, so only the "new id" line tells
        /// the two apart in the log.
        /// </summary>
        static public void disp_DshRecipeRename(PrilavelRecipeRename info)
        {
            OutLog("----- Class DshRecipenameAction -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    new id    = " + info.new_rcpid);
            OutLog("");
        }

        /// <summary>
        /// func picks the extra fields: 8 adds rmspace, 10 adds rcpstate and rcpver, and any other
        /// number prints only rmack and the errors.
        /// </summary>
        static public void disp_DshS15Rsp(int func, RecipeResponse info)
        {
            OutLog("----- Class DshS15Rsp - S15F" + func.ToString() + " -----");
            if (func == 8)
            {
                OutLog("    rmspace   = " + info.rmspace.ToString());
            }
            if (func == 10)
            {
                OutLog("    rcpstate  = " + info.rcpstate.ToString());
                OutLog("    rcpver    = " + info.rcpver);
            }
            OutLog("    rmack     = " + info.rmack.ToString());
            OutLog("    err_count = " + info.count.ToString());
            int count = info.count;
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                    OutLog("         errtext = " + info.list[i].errtext);
                }
            }
            OutLog("");
        }

        static public void disp_DshRecipeRetrieve(DshRecipeRetrieve info)
        {
            OutLog("----- DshRcpRetrieve Class Information -----");
            OutLog("    id      = " + info.rcpid);
            OutLog("    seccode = " + info.seccode.ToString());
            OutLog("");
        }
        
        static public void disp_DshRcpS15F18Rsp(RecipeSectionResponse info)
        {
            OutLog("----- Class DshRcpS15F18Rsp -----");
            // A null m_secnm prints "(none)" in place of a name and attribute list.
            if (info.m_secnm != null)
            {
                OutLog("    RCPSECNM   = " + info.m_secnm.secnm);
                disp_attr_list(info.m_secnm.attr_count, info.m_secnm.attr_list);
            }
            else
                OutLog("    RCPSECNM   = (none)");
            OutLog("    rcpbody    = " + info.rcpbody);
            // Each secnm_list entry prints its name and then its attributes through
            // disp_attr_list.
            OutLog("    secnm count= " + info.s_count.ToString());
            if (info.s_count > 0)
            {
                for (int i = 0; i < info.s_count; i++)
                {
                    OutLog("      " + i.ToString() + ". secnm = " + info.secnm_list[i].secnm);
                    disp_attr_list(info.secnm_list[i].attr_count, info.secnm_list[i].attr_list);
                }
            }
            OutLog("    rmack     = " + info.rmack.ToString() );
            OutLog("    err_count = " + info.err_count.ToString());
            // The error list follows rmack and is bounded by err_count.
            if (info.err_count > 0)
            {
                for (int i = 0; i < info.err_count; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                    OutLog("         errtext = " + info.err_list[i].errtext);
                }
            }
            OutLog("");
        }

        /// <summary>
        /// Prints the count, then the name and formatted value of each of the first count entries.
        /// </summary>
        static public void disp_attr_list(int count, DshObjPara[] list)
        {
            OutLog("        attr count = " + count.ToString());
            // With count 0 only the count line appears; a negative count also prints nothing more,
            // because the loop test fails at once.
            if (count == 0)
                return;
            for (int i = 0; i < count; i++)
            {
                OutLog("          " + i.ToString() + ". attr name  = " + list[i].name);
                string str;
                str = DshLib.DshPtrToFmtDataString(list[i].value, list[i].format, list[i].size);
                OutLog("             attr value = " + str);
            }
        }
   }
}
