using System;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Attributes;

namespace Brivelin.CyCore.Editing.AssignProperties
{
	/// <summary>
	/// Assigns the property values of a source object to other objects of its type: a wizard with
	/// the ChooseSourceProps and ChooseTarget data; on OK each target takes the values of the
	/// source's property objects that are marked [AssignableProperty], inside the target's own
	/// update (InitializeUpdate/FinalizeUpdate, so with undo).
	/// </summary>
	public sealed class AssignProperties
	{
		private AssignProperties()
		{
		}

		public static void AssignObjectProperties(IBaseObject sourceObject)
		{
			if (sourceObject == null)
				return;
			ChooseTargetData targetData = new ChooseTargetData(sourceObject);
			CyDialogDataList dlgList = new CyDialogDataList(null, 2);
			dlgList.Add(new ChooseSourcePropsData(sourceObject));
			dlgList.Add(targetData);

			CyWizard dlgWizard = new CyWizard();
			dlgWizard.Text = ResourceHelper.GetString("mnuToolAssignProperties");
			DialogResult result = dlgWizard.ShowDialog(Application.MDIWindow, dlgList);
			dlgWizard.Dispose();
			if (result == DialogResult.OK)
				Assign(sourceObject as BaseObject, targetData.TargetObjects);
		}

		/// <summary>
		/// Copies the assignable values of the source's property objects into each target's property
		/// object of the same type; gives the number of targets changed.
		/// </summary>
		internal static int Assign(BaseObject source, Collections.BaseObjectCollList targets)
		{
			if (source == null || targets == null)
				return 0;
			int changed = 0;
			foreach (IBaseObject item in targets)
			{
				BaseObject target = item as BaseObject;
				if (target == null || target == source || !target.IsMutableBy(Modifications.AssignProperties))
					continue;
				bool initializeResult = target.InitializeUpdate();
				foreach (BaseProperties sourceProps in source.Properties)
				{
					BaseProperties targetProps = sourceProps == null ? null : target.Properties.GetTypedObject(sourceProps.GetType());
					if (targetProps == null || targetProps.GetType() != sourceProps.GetType())
						continue;
					foreach (PropertyInfo info in sourceProps.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
					{
						if (info.CanRead && info.CanWrite && info.GetIndexParameters().Length == 0 && info.IsDefined(typeof(AssignablePropertyAttribute), true))
							info.SetValue(targetProps, info.GetValue(sourceProps, null), null);
					}
				}
				target.FinalizeUpdate(initializeResult);
				changed++;
			}
			return changed;
		}
	}
}
