namespace PrinoRix
{
    //
    // ID とその名前のリスト
    //
    public class DshIdList
    {
        private int id_count = 0;
        public uint[] id_list;

        public string[] name_list;

        public DshIdList(int n1, int n2, int n3)
        {
            init_list(n1, n2, n3);
        }

        public void init_list(int n1, int n2, int n3)
        {
            id_count = n1;
            if (n1 > 0) id_list = new uint[n1];

            if (n3 > 0) name_list = new string[n3];
        }

        public string get_name(int i)
        {
            if (i < 0 || i >= id_count) return "";
            return name_list[i];
        }

        public int get_id_count()
        {
            return id_count;
        }
    }
}
