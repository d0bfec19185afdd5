/*
 * Page class holding three KolorPicker controls and two labels, with no behavior of its own. No
 * handlers are attached to any of them and Page_Load does nothing, so the page adds nothing to
 * what the controls do on their own. Each property setter only stores the instance it is given.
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
	
	public class sample_multiple : System.Web.UI.Page
	{
		#region " Web Form Designer Generated Code "

		public sample_multiple()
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
	
		[AccessedThroughProperty("KolorPicker2")]private Fenrerix.KolorPicker _KolorPicker2;
		
		[AccessedThroughProperty("Label2")]private System.Web.UI.WebControls.Label _Label2;
		
		/// <summary>
		/// Despite its name, this field holds a KolorPicker, not a button; it is used through the
		/// btnBackColor property like the other pickers.
		/// </summary>
		[AccessedThroughProperty("btnBackColor")]private Fenrerix.KolorPicker _btnBackColor;
		
		[AccessedThroughProperty("KolorPicker3")]private Fenrerix.KolorPicker _KolorPicker3;
		
		[AccessedThroughProperty("Label1")]private System.Web.UI.WebControls.Label _Label1;
		
		protected virtual KolorPicker KolorPicker2
		{
			[System.Diagnostics.DebuggerNonUserCode]get
			{
				return _KolorPicker2;
			}
			// Unlike the picker setters on the other demo pages, this setter wires no ColorChanged
			// handler, so color changes on KolorPicker2 reach no code in this class.
			[MethodImpl(MethodImplOptions.Synchronized), System.Diagnostics.DebuggerNonUserCode]set
			{
				if (_KolorPicker2 != null)
				{
				}
				_KolorPicker2 = value;
				if (_KolorPicker2 != null)
				{
				}
			}
		}
		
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
		
		protected virtual KolorPicker btnBackColor
		{
			[System.Diagnostics.DebuggerNonUserCode]get
			{
				return _btnBackColor;
			}
			// The null checks around the store have empty bodies, so nothing is attached or
			// detached when the reference changes.
			[MethodImpl(MethodImplOptions.Synchronized), System.Diagnostics.DebuggerNonUserCode]set
			{
				if (_btnBackColor != null)
				{
				}
				_btnBackColor = value;
				if (_btnBackColor != null)
				{
				}
			}
		}
		
		protected virtual System.Web.UI.WebControls.Label Label2
		{
			[System.Diagnostics.DebuggerNonUserCode]get
			{
				return _Label2;
			}
			[MethodImpl(MethodImplOptions.Synchronized), System.Diagnostics.DebuggerNonUserCode]set
			{
				if (_Label2 != null)
				{
				}
				_Label2 = value;
				if (_Label2 != null)
				{
				}
			}
		}
		
		protected virtual KolorPicker KolorPicker3
		{
			[System.Diagnostics.DebuggerNonUserCode]get
			{
				return _KolorPicker3;
			}
			[MethodImpl(MethodImplOptions.Synchronized), System.Diagnostics.DebuggerNonUserCode]set
			{
				if (_KolorPicker3 != null)
				{
				}
				_KolorPicker3 = value;
				if (_KolorPicker3 != null)
				{
				}
			}
		}
	
		/// <summary>
		/// This is empty, so nothing in this page reads the pickers' colors on load or postback.
		/// </summary>
		private void Page_Load(object sender, System.EventArgs e)
		{
		}
	}
}
