/*
 * Shows the picker's selected color as HTML text in a label on every page load, and paints the
 * label's background with that color when the picker raises ColorChanged.
 */
namespace KolorPicker_DemoCS {
	using System;
	using System.ComponentModel;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using Fenrerix;

	public class kolorpicker_clickjavascript : Page {
		protected Label Label1;
		protected KolorPicker KolorPicker1;

		private void Page_Load(object sender, EventArgs e) => Label1.Text = "The selected color is " + KolorPicker1.SelectedColorHTML();

		/// <summary>
		/// Handlers are attached here, ahead of base.OnInit and the Load stage, so Page_Load is
		/// wired before Load fires.
		/// </summary>
		protected override void OnInit(EventArgs e) {
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		private void InitializeComponent() { 
			KolorPicker1.ColorChanged += new KolorPicker.ColorChangedEventHandler(KolorPicker1_ColorChanged);
			Load += new System.EventHandler(Page_Load);
		}

		private void KolorPicker1_ColorChanged(object sender, EventArgs e) => Label1.BackColor = KolorPicker1.SelectedColor;
	}
}
