namespace PrinoRix
{
    internal enum WP_ACCESS_MODE
    {
        AUTO = 1
    }
}
