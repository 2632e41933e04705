/*
 * Holds only the logging helper, which appends a newline before writing to DshLog.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_fmt_data
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
    }
}
