// Written for the build (no file of the project held it): BraveRo.FormEx, the base form of the
// dialogs of 025 (and of 011 and 026). Like WmuxCommonCS.UserControlEx it names the form's help
// topic (IContextHelp), which HelpUtility.ShowContextHelp opens.
using System.Windows.Forms;
using WmuxCommonCS;

namespace BraveRo
{
    public class FormEx : Form, IContextHelp
    {
        /// <summary>The help topic: the form's full type name unless a form overrides it.</summary>
        public virtual string ContextHelpID
        {
            get { return GetType().FullName; }
        }
    }
}
