// The layers dialog the drawing's context menu opens: one check box per
// layer (LayerTag); a change of a check sets the layer's visibility at once and raises LayersChanged.
using System;
using System.Collections;
using System.Windows.Forms;

namespace DorroTo.RenderControl
{
	public class FormLayers : Form
	{
		private readonly ArrayList m_alLayers;
		private readonly CheckedListBox checkedListLayers = new CheckedListBox();

		public event MethodInvoker LayersChanged;

		public FormLayers(ref ArrayList Layers)
		{
			m_alLayers = Layers ?? new ArrayList();
			Text = "Layers";
			StartPosition = FormStartPosition.CenterParent;
			checkedListLayers.Dock = DockStyle.Fill;
			checkedListLayers.CheckOnClick = true;
			foreach (LayerTag oLayer in m_alLayers)
				checkedListLayers.Items.Add(oLayer, oLayer.fVisible);
			checkedListLayers.ItemCheck += checkedListLayers_ItemCheck;
			Button buttonClose = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
			Controls.Add(checkedListLayers);
			Controls.Add(buttonClose);
			AcceptButton = buttonClose;
		}

		private void checkedListLayers_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			((LayerTag)checkedListLayers.Items[e.Index]).fVisible = e.NewValue == CheckState.Checked;
			LayersChanged?.Invoke();
		}
	}
}
