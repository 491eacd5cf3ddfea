namespace Dial
{
	public partial class _Default
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;

		protected System.Web.UI.WebControls.DropDownList DropDownListLine;

		protected System.Web.UI.WebControls.TextBox TextBoxNumber;

		protected System.Web.UI.WebControls.Button ButtonDial;

		protected System.Web.UI.WebControls.Label LabelError;
	}
}
