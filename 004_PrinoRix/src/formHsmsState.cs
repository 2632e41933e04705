using System.Windows.Forms;

namespace PrinoRix
{
    // formMain.fhsms の型
    public class formHsmsState : Form
    {
    }
}
