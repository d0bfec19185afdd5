/*
 * Records which picker events fire during a request. Page_Load writes the selected color and a
 * heading into Label2, then the Click and ColorChanged handlers each append a line, and
 * ColorChanged also tints Label1 with the new color.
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

	public class kolorpicker_events : Page {
		protected KolorPicker KolorPicker1;
		protected Label Label1;
		protected Label Label2;


		/// <summary>
		/// This assigns rather than appends, so Label2 starts fresh on each request; handler lines
		/// show under the heading only if they run after this.
		/// </summary>
		private void Page_Load(object sender, EventArgs e) => Label2.Text = "Selected color:<br><b>" + KolorPicker1.SelectedColorHTML() + "</b><br><br>Event(s) raised:<br>";

		protected override void OnInit(EventArgs e) {
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		private void InitializeComponent() { 
			KolorPicker1.Click += new KolorPicker.ClickEventHandler(KolorPicker1_Click);
			KolorPicker1.ColorChanged += new KolorPicker.ColorChangedEventHandler(KolorPicker1_ColorChanged);
			Load += new System.EventHandler(Page_Load);
		}

		private void KolorPicker1_ColorChanged(object sender, EventArgs e) {
			Label2.Text += "- <b>ColorChanged</b><br>";
			Label1.BackColor = KolorPicker1.SelectedColor;
		}

		private void KolorPicker1_Click(object sender, EventArgs e) => Label2.Text += "- <b>Click</b><br>";
	}
}
