namespace KolorPicker_DemoVB
{
	using System;
	using System.Web;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	
	public abstract class NavControlBase : System.Web.UI.UserControl
	{
		#region " Web Form Designer Generated Code "

		public NavControlBase()
		{
			base.Init += new System.EventHandler(Page_Init);
			base.Load += new System.EventHandler(Page_Load);
		}
		
		private void Page_Init(object sender, System.EventArgs e)
		{
			// CODEGEN: This method call is required by the Web Forms Designer
			// Do not modify it using the code editor.
			
			InitializeComponent();
		}

		#endregion

		#region " Web Form Designer Generated Code "

		//This call is required by the Web Form Designer.
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent() 
		{    
			
		}
		#endregion
	
		private void Page_Load(object sender, System.EventArgs e)
		{
		}
	}
}
