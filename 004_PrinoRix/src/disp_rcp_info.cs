/*
 * Logs recipe records and S15 responses through DshLog.log. Attribute lists, whether on a recipe
 * or on a recipe section, print a name and a value that DshLib.DshPtrToFmtDataString builds from
 * value, format and size; section attributes go through disp_attr_list. disp_DshS15Rsp and
 * disp_DshRcpS15F18Rsp end with the same block: rmack, an error count, then numbered error codes
 * and texts.
 */
using ObdeLia;
namespace PrinoRix
{
    class disp_rcp_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshRecipe(ref DshRecipe info)
        {
            OutLog("----- Class DshRecipe - recipe_info() -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    name      = " + info.name);
            OutLog("    rcpbody   = " + info.rcpbody);
            OutLog("    state     = " + info.state.ToString());
            OutLog("    attr_count= " + info.attr_count.ToString());
            // attr_count bounds attr_list, so the array must hold at least that many entries.
            for (int i = 0; i < info.attr_count; i++)
            {
                OutLog("     " + i.ToString() + ". attr name  = " + info.attr_list[i].name);
                string str = DshLib.DshPtrToFmtDataString(info.attr_list[i].value, info.attr_list[i].format, info.attr_list[i].size);
                OutLog("        attr value = " + str);
            }
            OutLog("");
        }
        public static void disp_DshRecipeNameAction(ref DshRecipeNameAction info)
        {
            OutLog("----- Class DshRecipenameAction -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    cmd       = " + info.cmd.ToString());
            OutLog("");
        }
        public static void disp_DshRecipeRename(ref PrilavelRecipeRename info)
        {
            OutLog("----- Class DshRecipenameAction -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    new id    = " + info.new_rcpid);
            OutLog("");
        }
        public static void disp_DshS15Rsp(int func, ref RecipeResponse info)
        {
            OutLog("----- Class DshS15Rsp - S15F" + func.ToString() + " -----");
            // The function number picks the extra fields: 8 adds rmspace, 10 adds rcpstate and
            // rcpver, and any other number prints only rmack and the errors. For example, func 10
            // gives the lines rcpstate, rcpver, rmack and err_count.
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
        public static void disp_DshRecipeRetrieve(ref DshRecipeRetrieve info)
        {
            OutLog("----- DshRcpRetrieve Class Information -----");
            OutLog("    id      = " + info.rcpid);
            OutLog("    seccode = " + info.seccode.ToString());
            OutLog("");
        }
        public static void disp_DshRcpS15F18Rsp(ref RecipeSectionResponse info)
        {
            OutLog("----- Class DshRcpS15F18Rsp -----");
            // m_secnm is optional: when it is null, a "(none)" line replaces the section name and
            // its attributes; when it is set, its attributes follow it through disp_attr_list.
            if (info.m_secnm != null)
            {
                OutLog("    RCPSECNM   = " + info.m_secnm.secnm);
                disp_attr_list(info.m_secnm.attr_count, info.m_secnm.attr_list);
            }
            else OutLog("    RCPSECNM   = (none)");
            OutLog("    rcpbody    = " + info.rcpbody);
            OutLog("    secnm count= " + info.s_count.ToString());
            // s_count bounds secnm_list; each section prints its name, then its own attribute
            // block indented beneath it.
            if (info.s_count > 0)
            {
                for (int i = 0; i < info.s_count; i++)
                {
                    OutLog("      " + i.ToString() + ". secnm = " + info.secnm_list[i].secnm);
                    disp_attr_list(info.secnm_list[i].attr_count, info.secnm_list[i].attr_list);
                }
            }
            OutLog("    rmack     = " + info.rmack.ToString());
            OutLog("    err_count = " + info.err_count.ToString());
            // The errors come after rmack, in the same order as in disp_DshS15Rsp.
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
        /// Takes the count and the array separately so that both m_secnm and each entry of
        /// secnm_list can use it. The attr count line is always written, and a count of zero
        /// returns right after it.
        /// </summary>
        public static void disp_attr_list(int count, DshObjPara[] list)
        {
            OutLog("        attr count = " + count.ToString());
            if (count == 0) return;
            for (int i = 0; i < count; i++)
            {
                OutLog("          " + i.ToString() + ". attr name  = " + list[i].name);
                string str = DshLib.DshPtrToFmtDataString(list[i].value, list[i].format, list[i].size);
                OutLog("             attr value = " + str);
            }
        }
    }
}
