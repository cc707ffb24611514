using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;

namespace xWebConfigGenerator
{
	public class Global : System.Web.HttpApplication
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public Global()
		{
			InitializeComponent();
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}
		#endregion

		public void Application_Start(Object sender, EventArgs e)
		{
		}

		public void Session_Start(Object sender, EventArgs e)
		{
		}

		public void Application_BeginRequest(Object sender, EventArgs e)
		{
		}

		public void Application_AuthenticateRequest(Object sender, EventArgs e)
		{
		}

		public void Application_Error(Object sender, EventArgs e)
		{
		}

		public void Session_End(Object sender, EventArgs e)
		{
		}

		public void Application_End(Object sender, EventArgs e)
		{
		}
	}
}
