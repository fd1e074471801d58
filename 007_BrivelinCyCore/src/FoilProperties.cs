/*
 * Dialog data for a BFoil that adds one value, a level, to what BaseProperties holds, and plugs a
 * FoilPropertiesPage into a dialog page tree to edit it. The level goes along on every copy path:
 * the copy constructor and Clone, which uses it, both go through CopyLevelTo, and CopyValuesTo
 * copies the object name plus the level. Serialization writes the base data first and then the
 * level, and the serialization constructor reads it back under the same key expression.
 * AddDialogPages hands this instance to the new page through SetDataReference.
 */
using System;

using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	[System.Serializable]
	public class FoilProperties : Brivelin.CyCore.BaseProperties, Brivelin.CyGUI.Base.ICyDialogPageProvider
	{
		private double level;

		/// <summary>
		/// Passes the BFoil type and 0 to the base constructor; level starts at 0.
		/// </summary>
		public FoilProperties() : base(typeof(Brivelin.CyCore.BFoil), 0)
		{
		}

		public FoilProperties(Brivelin.CyCore.FoilProperties source) : base(source)
		{
			if (source == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(9099), A.UA.L(9112));
			}
			source.CopyLevelTo(this);
		}

		protected FoilProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
			this.level = (double)info.GetValue(A.UA.L(9088), typeof(double));
		}

		public double Level
		{
			get
			{
				return this.level;
			}
			set
			{
				this.level = value;
			}
		}

		public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
		{
			if (destination == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(7558));
			}
			// Copying onto itself returns early and changes nothing.
			if (destination == this)
			{
				return;
			}
			Brivelin.CyCore.FoilProperties foilProperty = destination as Brivelin.CyCore.FoilProperties;
			// Any other CyDialogData type is rejected with an exception instead of being partly
			// filled.
			if (foilProperty == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentException(A.UA.L(8937));
			}
			// Only the object name and the level are set on the destination by this method.
			foilProperty.objectName = this.objectName;
			this.CopyLevelTo(foilProperty);
		}

		public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
		{
			if (args == null)
			{
				// A null args adds no page and returns false.
				return false;
			}
			Brivelin.CyCore.FoilPropertiesPage foilPropertiesPage = new Brivelin.CyCore.FoilPropertiesPage();
			foilPropertiesPage.ListImage = ResourceHelper.LoadBitmap(A.UA.L(9050));
			foilPropertiesPage.TreeImage = ResourceHelper.LoadBitmap(A.UA.L(9069));
			foilPropertiesPage.SetDataReference(this);
			// With a parent node the page is nested under it; otherwise it is added at the top
			// level of the page container.
			if (args.ParentPageNode != null)
			{
				Brivelin.CyGUI.Base.CyPageNode cyPageNodes = args.ParentPageNode.PageNodes.Add(foilPropertiesPage);
			}
			else
			{
				Brivelin.CyGUI.Base.CyPageNode pageNodes = args.PageContainer.PageNodes.Add(foilPropertiesPage);
			}
			return true;
		}

		public override object Clone()
		{
			return new Brivelin.CyCore.FoilProperties(this);
		}

		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue(A.UA.L(9088), this.level);
		}

		private void CopyLevelTo(Brivelin.CyCore.FoilProperties destination)
		{
			destination.level = this.level;
		}
	}
}
