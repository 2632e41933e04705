namespace PrinoRix
{
    internal class s2f45_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }


    }

}
