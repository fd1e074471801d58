using System;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Serialization;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;

namespace DortaRo.Elements.Edit
{
	/// <summary>
	/// Helper element that shows the cut copies kept in its TrimCutProperties; its solids are
	/// gathered from those copies.
	/// </summary>
	public class TrimCutElement : AECElement
	{
		# region constructor/destructor

		/// <summary>
		/// Without a document the geometry is built at once; with a document it is built when the
		/// properties are applied.
		/// </summary>
		public TrimCutElement(TrimCutProperties props)
			: base((Document)null)
		{
			this.objectProps.Add(props);
			this.ConstructSolidGeometry();
		}

		public TrimCutElement(Document doc,TrimCutProperties props)
			: base(doc)
		{
			int ix=this.objectProps.Add(props);
		}
		
 		public TrimCutElement(TrimCutElement source)
 			:base(source)
 		{}
		#endregion

		#region methods

		public override object Clone()
		{
			return new TrimCutElement(this);
		}

		// called in document when props are inserted 
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			// Returns early when the event carries arguments, so the geometry is only rebuilt on a
			// plain apply.
			if (eventArgs != null && eventArgs.EventArgs != null)
				return;
			// will not executed when "Apply" button is pressed in "ElementProperties" dialog of the element of the CutTool  
			this.ConstructSolidGeometry();
		}

		public override object CloneUndo()
		{
			return new TrimCutElement(this);
		}


		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.Singular:
					return ResourceHelper.GetString(Constants._Trimcut_Name_Normal);
				case TypeNameCase.UpperCase:
					return ResourceHelper.GetString(Constants._Trimcut_Name_Normal);
				case TypeNameCase.LowerCase:
					return ResourceHelper.GetString(Constants._Trimcut_Name_Normal);
			}
			return ResourceHelper.GetString(Constants._Trimcut_Name_Normal);
		}

		/// <summary>
		/// Builds the solids of this element from the buffered cut objects
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			// Old solids are cleared first so repeated calls do not pile up solids.
			base.ClearSolidGeometry();

			// Each buffered copy builds its own solids, which are then added to this element;
			// ObjectsBuffer must be set before this runs.
			foreach (AECElement stencil in this.TrimProps.ObjectsBuffer)
			{
				stencil.ConstructSolidGeometry();
				this.Solids.AddRange(stencil.Solids);

				
			}
		}

		/// <summary>
		/// Trims the bars of the properties at their planes: the cut dialog previews the cut copies;
		/// on OK the bars are replaced in the document by their copies.
		/// </summary>
		internal static void CutObjects(Tool tool, TrimCutProperties props)
		{
			Cut(tool, props);
		}

		/// <summary>
		/// As CutObjects, for any elements cut freely with the planes.
		/// </summary>
		internal static void CutObjectsFree(Tool tool, TrimCutProperties props)
		{
			Cut(tool, props);
		}

		private static void Cut(Tool tool, TrimCutProperties props)
		{
			Document doc = tool.Document;
			TrimCutElement element = new TrimCutElement(doc, props);
			// The dialog page cuts into ObjectsBuffer and shows the copies instead of the originals;
			// on cancel it puts the originals back itself.
			if (element.ShowDialog() != System.Windows.Forms.DialogResult.OK || props.ObjectsBuffer == null)
				return;
			foreach (BaseObject original in props.Objects)
				doc.Remove(original, Document.UndoMode.CreateItem);
			foreach (BaseObject copy in props.ObjectsBuffer)
				doc.ViewManRemove(copy, true);
			doc.Insert(props.ObjectsBuffer, tool.Foil, Document.UndoMode.CreateItem);
		}

		#endregion

		#region properties

		public TrimCutProperties TrimProps { get { return this.objectProps.GetTypedObject(typeof(TrimCutProperties)) as TrimCutProperties; } }
		#endregion

	}
}
