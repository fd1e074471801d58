/*
 * Represents a collision element in the document. Its constructor registers a private clone of the
 * given PsiCollisionProperties and binds that clone's materials to the element's visualization
 * materials. Its shaded 3D model restyles the first visualization material to matte red without a
 * texture. Any move, resize, rotate, mirror or surface change is rejected through IsMutableBy. The
 * 2D outline comes from the parent Plot2DElement, and CollProps finds the element's collision
 * properties among its registered properties.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.PrilaZo;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	[Serializable]
	public class PsiCollisionElement : AECElement, ICloneable, global::System.Runtime.Serialization.ISerializable, IPsiTherm3DElement, IPsiTherm3DPlotElement
	{
		#region Construction and Destruction
		/// <summary>
		/// With null properties the element is created with no registered properties and no
		/// materials bound.
		/// </summary>
		public PsiCollisionElement(Document doc, PsiCollisionProperties properties)
			: base(doc)
		{
            // check if properties is not null
            if(properties != null)
            {
                // A clone is registered rather than the caller's object, so the element keeps its
                // own copy; the returned id is only kept locally.
                PsiCollisionProperties localProps = properties.Clone() as PsiCollisionProperties;
                // add properties to document and remember unique id
                int propsID = this.objectProps.Add(localProps);

                // instantiate visu materials
                localProps.Materials.CloneOrInstantiateVisuMaterials();

                // set visualization materials
                if(this.visualizationMaterials != null)
                {
                    // The indices are reset only when the visualization material list exists but
                    // is still empty, and they are reset on the passed-in properties' materials;
                    // afterwards UpdateVisuMaterials binds the clone's materials to this element's
                    // list.
                    if(this.visualizationMaterials.Count < 1)
                    {
                        foreach (AECMaterial aecm in properties.Materials)
                        {
                            aecm.ResetVisuMaterialIndex();
                        }
                    }
                }
                localProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
            }
		}
		public PsiCollisionElement(PsiCollisionElement source)
			: base(source)
		{

		}
		protected PsiCollisionElement(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{

		}
		#endregion

		#region ICloneable Members
		public override object Clone()
		{
			// A fresh guid makes the copy a separate document object; CloneUndo below uses the
			// same copy constructor but does not assign a new guid.
			return new PsiCollisionElement(this) { objectGuid = Guid.NewGuid() };
		}
		#endregion

		public override bool SaveToSymbolFile
		{
			get { return false; }
		}

		public override bool IsMutableBy(Modifications modification)
		{
			// One matching flag is enough to make the element immutable, so a modification
			// carrying MovedAlone together with any other flag is refused as well.
			if (CyUtil.FlagSet.AnyFlagsSet(modification, Modifications.MovedAlone | Modifications.Resized | Modifications.Rotated | Modifications.Mirrored | Modifications.SurfacesChanged))
			{
				return false;
			}
			return true;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{

		}

		#region geometry
		/// <summary>
		/// called to get visualization object, eg shaded 3D model
		/// </summary>
		public override ISceneNode GetVisualizationObject()
		{
			// The base call prepares the visualization; its return value is ignored and the field
			// is returned, which is null when nothing was built.
			ISceneNode o = base.GetVisualizationObject();
			if(this.visualizationObject != null)
			{
				try
				{
					// Only the first visualization material is restyled: red base colour, diffuse
					// intensity 0.9, no specular highlight and no texture. Exceptions are
					// swallowed so the model is still returned.
					if(this.VisualizationMaterials.Count > 0)
					{
						IMaterial visuMat = this.VisualizationMaterials[0];
						visuMat.BaseColor = new MeltaBex.Color4(System.Drawing.Color.Red);
						visuMat.DiffuseIntensity = .9;
						visuMat.SpecularIntensity = 0.0;
						visuMat.BaseTexture = null;
					}

				}
				catch
				{
				}
			}
			return this.visualizationObject;
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
			base.Insert3DRep(viewMan);
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// An element whose view-specific flag differs from what the view manager prefers
				// is left out of that view.
				if (viewMan.PrefersViewSpecific)
				{
					if (!this.IsViewSpecific)
						return;
				}
				else
				{
					if (this.IsViewSpecific)
						return;
				}
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}

		/// <summary>
		/// After the base rebuilds the solid geometry, the cached visualization object is disposed
		/// so that it does not outlive the geometry it was built from.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry();
			try
			{
				if (this.visualizationObject != null)
					this.DisposeVisualizationObject(false);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}

		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// Returns null when the parent is not a Plot2DElement.
			return (this.Parent as Plot2DElement)?.GetPoly2D(viewMan);
		}
		#endregion

		#region IReconstructReferences members
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
		}
		#endregion

		protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified(sender, eventArgs);
		}

		public override object CloneUndo()
		{
			return new PsiCollisionElement(this);
		}

		#region IUICanCreateDialogPages members
		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Without a page dialog no pages are prepared and null is returned.
			if (args.PageDialog == null) {
				return null;
			}
			((System.Windows.Forms.Control)args.PageDialog).Text = ResourceHelper.GetString("PsiTherm_2D.PsiCollisionElement.UI.FullName");
			System.Collections.IList arrayList = this.AddDialogPages(args);
			// The dialog is set to raise its data events only after a change has been made.
			args.PageDialog.DataEventHandling = Brivelin.CyGUI.Base.PageEventHandlingType.AfterDataChange;
			return arrayList;
		}
		#endregion

		public override void GetObjectData(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
		{
			// The version is set before the base writes the object data, so version 1 is what gets
			// stored.
			this.ObjectVersion = 1;
			base.GetObjectData(info, context);
		}

		#region IPsiTherm3D Members
		public bool IsPartOfPsiTherm
		{
			get { return true; }
		}
		#endregion

		#region IPsiTherm3DPlotElement Members
		public bool IsPlotElement
		{
			get { return true; }
		}
		#endregion

		#region public Properties
		public PsiCollisionProperties CollProps
		{
			// Returns the first PsiCollisionProperties among the registered properties. If there
			// is none, a new default instance is returned, which carries the default collision
			// material but is not registered with the element, so changes made to it are not kept.
			get { 
				// only one property
				foreach (BaseProperties prop in this.Properties)
				{
					if (prop is PsiCollisionProperties)
						return prop as PsiCollisionProperties;
				}

				//nicht gefunden
				return new PsiCollisionProperties(typeof(PsiCollisionElement), 0);
			}
		}
		#endregion
	}
}
