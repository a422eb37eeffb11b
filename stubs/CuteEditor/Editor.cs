// Stand-in for the commercial CuteEditor HTML editor control (not served by any registry): a
// multi-line text box whose Text is the edited HTML, the one member the template pages use.
namespace CuteEditor
{
    public class Editor : System.Web.UI.WebControls.TextBox
    {
        public Editor()
        {
            this.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine;
        }
    }
}
