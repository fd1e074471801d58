/*
 * Creates a WinForms UserControl and filters a BaseObjectCollList that is given such a control.
 */
using System.Windows.Forms;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore.Editing.AssignProperties
{
	public interface IChooseTargetOptionsProvider
	{
		UserControl CreateOptionsControl();
		void FilterTargetObjects(BaseObjectCollList targetObjects, UserControl optionsControl);
	}
}
