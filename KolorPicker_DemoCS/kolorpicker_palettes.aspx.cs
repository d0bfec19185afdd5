/*
 * Lets a dropdown choose which palette the color picker shows, and reports the selected color.
 * Page_Load writes the color text into Label2, ColorChanged tints Label2's background, and
 * SelectedIndexChanged maps the dropdown's position to a KPalette value.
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

	public class kolorpicker_palettes : Page {
		protected KolorPicker KolorPicker1;
		protected DropDownList DropDownList1;
		protected Label Label2;

		private void Page_Load(object sender, EventArgs e) => Label2.Text = "The selected color is " + KolorPicker1.SelectedColorHTML();

		protected override void OnInit(EventArgs e) {
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		private void InitializeComponent() { 
			KolorPicker1.ColorChanged += new KolorPicker.ColorChangedEventHandler(KolorPicker1_ColorChanged);
			DropDownList1.SelectedIndexChanged += new EventHandler(DropDownList1_SelectedIndexChanged);
			Load += new System.EventHandler(Page_Load);
		}

		private void KolorPicker1_ColorChanged(object sender, EventArgs e) => Label2.BackColor = KolorPicker1.SelectedColor;

		private void DropDownList1_SelectedIndexChanged(object sender, EventArgs e) {
			// Matches by position only, so the dropdown's item order must follow these cases; any
			// other index, such as -1 when nothing is selected, falls through and leaves Palette
			// unchanged.
			switch (DropDownList1.SelectedIndex) {
				case 0:
					KolorPicker1.Palette = KolorPicker.KPalette.WebSafe;
					break;
				case 1:
					KolorPicker1.Palette = KolorPicker.KPalette.GreyScale;
					break;
				case 2:
					KolorPicker1.Palette = KolorPicker.KPalette.Basic;
					break;
				case 3:
					KolorPicker1.Palette = KolorPicker.KPalette.Gradient;
					break;
			}
		}
	}
}
