/*
 * Immutable holder for one toolbox tab: the control it shows, its text and image, and a key built
 * from the text.
 */
using System.Windows.Forms;
using System.Drawing;

namespace Brivelin.CyCore.PlugIn
{
	public class ToolboxItemData
	{
        #region Member Variables

        private readonly Control _control;
        private readonly string _key;
        private readonly string _text;
        private readonly Image _image;

        #endregion

        public ToolboxItemData(Control control, string tabText, Image tabImage)
		{
			_control = control;
			// Two tabs with the same text get the same key.
			_key = "Brivelin_CyCore_ToolBox:" + tabText;
			_text = tabText;
			_image = tabImage;
		}

		public Control Control
		{
			get { return _control; }
		}

		public string Key
		{
            get { return _key; }
		}

        public string Text
        {
            get { return _text; }
        }

        public Image Image
        {
            get { return _image; }
        }
	}
}
