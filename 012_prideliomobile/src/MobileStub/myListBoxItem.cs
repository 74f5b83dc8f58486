/*
 * Pairs display text with any tag object; ToString returns only the text, so a ListBox holding
 * these items shows the text while the tag carries the data.
 */
using System.Windows.Forms;
using Newtonsoft.Json;
using pridelio.mobile;

namespace MobileStub
{
	public class myListBoxItem {
		public string Text = "";
		public object Tag = null;
	
		public myListBoxItem(string text, object tag) {
			this.Text = text;
			this.Tag = tag;
		}		
		
		public override string ToString() {
			return this.Text;
		}

	}
}
