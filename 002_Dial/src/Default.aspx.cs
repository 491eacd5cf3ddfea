/*
 * Lets a user pick a telephony line from a dropdown and place an outgoing call on it. On first
 * load the dropdown is filled with line names. On Dial the selected name is matched back to a
 * line, which is opened if needed, and the trimmed number is dialed. Validation messages and TAPI
 * errors appear in the error label.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Traysoft.AddTapi;

namespace Dial
{
	public partial class _Default : System.Web.UI.Page
	{
		protected void Page_Load(object sender, EventArgs e)
		{
			// Items.Add appends, so refilling on postbacks would add every name again.
			if( !IsPostBack )
				FillLinesDropDown();
		}

		protected void ButtonDial_Click(object sender, EventArgs e)
		{
			// Clears the previous click's message so only this attempt's outcome shows.
			LabelError.Text = null;
			try
			{
				ListItem selected = DropDownListLine.SelectedItem;
				// Matching is by display text, so if two lines share a name the first one wins.
				TapiLine line = GetLineByName( selected != null ? selected.Text : null );
				if( line == null )
				{
					LabelError.Text = "Please select line for outgoing call";
					return;
				}

				// If line is not already open, open it
				if( !line.IsOpen )
					line.Open( false, null, TapiMediaMode.Interactive );

				// Enter the number and hit Dial
				string address = TextBoxNumber.Text.Trim();
				// This check runs after the line is opened, so an empty number still leaves the
				// line open.
				if (String.IsNullOrEmpty(address))
				{
					LabelError.Text = "Please enter number to dial";
					return;
				}

				// Do outgoing call
				line.Dial( address, false, TapiMediaMode.Interactive );
			}
			catch( TapiException ex )
			{
				// The call could not be placed 
				LabelError.Text = ex.Message;
			}
		}


		private void FillLinesDropDown()
		{
			foreach( TapiLine line in TapiApp.Lines )
				DropDownListLine.Items.Add( line.Name );
		}

		private TapiLine GetLineByName( string name )
		{
			foreach( TapiLine line in TapiApp.Lines )
				if( line.Name == name )
					return line;

			return null;
		}

	}
}
