using System;
using System.Web;

using Traysoft.AddTapi;

namespace Dial
{
	public class Global : System.Web.HttpApplication
	{
		protected void Application_Start(object sender, EventArgs e)
		{
			// do not use syncronization context as we will modify UI from
			// TAPI events in current thread
			TapiApp.UseSynchronizationContext = false;

			// Initialize runs once per application start, so every page shares the same
			// TapiApp.Lines list.
			TapiApp.Initialize( "Dial Sample" );
		}

		protected void Application_End( object sender, EventArgs e )
		{
			// Shutdown is the counterpart of Initialize and runs when the application ends.
			TapiApp.Shutdown();
		}

	}
}
