/*
 * Demo page that reports the picker's color twice: as HTML text in the label on every load, and as
 * the label's background whenever ColorChanged fires. The constructor hooks Init and Load, and the
 * KolorPicker1 setter keeps the ColorChanged handler attached to whichever picker instance is
 * stored.
 */
namespace KolorPicker_DemoVB
{
	using System;
	using System.ComponentModel;
	using System.Runtime.CompilerServices;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using Fenrerix;
	
	public class WebForm3 : System.Web.UI.Page
	{
		#region " Web Form Designer Generated Code "

		public WebForm3()
		{
			// The lifecycle handlers are attached here, so they exist before Init and Load are
			// raised.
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
	
		[AccessedThroughProperty("KolorPicker1")]private Fenrerix.KolorPicker _KolorPicker1;
		
		[AccessedThroughProperty("Label1")]private System.Web.UI.WebControls.Label _Label1;
		
		protected virtual System.Web.UI.WebControls.Label Label1
		{
			[System.Diagnostics.DebuggerNonUserCode]get
			{
				return _Label1;
			}
			[MethodImpl(MethodImplOptions.Synchronized), System.Diagnostics.DebuggerNonUserCode]set
			{
				if (_Label1 != null)
				{
				}
				_Label1 = value;
				if (_Label1 != null)
				{
				}
			}
		}
		
		protected virtual KolorPicker KolorPicker1
		{
			[System.Diagnostics.DebuggerNonUserCode]get
			{
				return _KolorPicker1;
			}
			[MethodImpl(MethodImplOptions.Synchronized), System.Diagnostics.DebuggerNonUserCode]set
			{
				// The handler is unhooked from the outgoing picker before the field is replaced,
				// so only the current instance can change Label1's color. The setter is
				// synchronized on the page.
				if (_KolorPicker1 != null)
				{
					_KolorPicker1.ColorChanged -= new Fenrerix.KolorPicker.ColorChangedEventHandler(KolorPicker1_ColorChanged);
				}
				_KolorPicker1 = value;
				if (_KolorPicker1 != null)
				{
					_KolorPicker1.ColorChanged += new Fenrerix.KolorPicker.ColorChangedEventHandler(KolorPicker1_ColorChanged);
				}
			}
		}
	
		private void Page_Load(object sender, System.EventArgs e)
		{
			// There is no postback check, so this text is rewritten on every request.
			Label1.Text = ("The selected color is " + KolorPicker1.SelectedColorHTML());
		}

		private void KolorPicker1_ColorChanged(object sender, System.EventArgs e)
		{
			// change the background color of the Label control
			// to the selected color
			Label1.BackColor = KolorPicker1.SelectedColor;
		}
	}
}
