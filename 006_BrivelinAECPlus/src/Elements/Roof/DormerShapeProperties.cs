/*
 * Dialog properties for a dormer shape that also build its 3D preview. CreatePreview clones the
 * dialog's parent dormer with its children and copies the edited values into the clone. It then
 * wraps the clone in a temporary roof made by GetParentRoof from the parent section's reference
 * edge, rebuilds that roof and moves its solids onto the clone for display. CreatePreviewObject
 * and UpdatePreviewObject both rebuild the preview from scratch. RoofSections caches the dormer's
 * section data until ClearBuffer, falling back to TemplateRoofSections while cursoring or when no
 * sections exist.
 */
#region Using directives
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Public;

// System.

using System;
using System.Runtime.Serialization;

using System.Windows.Forms;
using Brivelin.CyMath;

using Brivelin.CyAEC.Elements;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;

#endregion // Using directives

using Brivelin.AECPlus;

using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.Elements.Roof;

using Brivelin.CyMath.Geo3D;

namespace Brivelin.AECPlus.Elements.Roof
{
	#region DormerShapeProperties

	[Serializable]
	public class DormerShapeProperties : DormerBaseProperties
	{
		#region Constructors and Finalizer
		public DormerShapeProperties(eDormerTypes typ)
			: base(typ, typeof(BaseDormerShape))
		{
		}

		public DormerShapeProperties(eDormerTypes typ, RoofSection parentSection, Vector2 localPosition)
			:base(typ, parentSection, localPosition)
		{
		}

		public DormerShapeProperties(DormerShapeProperties source)
			: base(source)
		{
			// The section cache is not shared with the source; only the cursoring flag is copied,
			// so the copy collects its sections again on first access.
			this.theSectionList = null;
			this.mCursoring = source.mCursoring;
		}

		public DormerShapeProperties(DormerBaseProperties source, eDormerTypes typ, RoofSection parentSection, Vector2 localPosition)
			:base(source, typ, parentSection, localPosition)
		{
		}

		public DormerShapeProperties(
			DormerBaseProperties source,
			bool cursoring
			)
			: base(source)
		{
			this.theSectionList = null;
			// The cursoring state is taken from the argument, because the source may be any
			// DormerBaseProperties.
			this.mCursoring = cursoring;
		}
		#endregion




		#region Serialization relevant stuff
		protected DormerShapeProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		public override object Clone()
		{
			return new DormerShapeProperties(this);
		}

		/// <summary>
		/// The destination must be a DormerShapeProperties; for any other type the cast yields null
		/// and the assignment throws before base.CopyValuesTo runs.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			(destination as DormerShapeProperties).IsCursoring = this.IsCursoring;
			base.CopyValuesTo(destination);
		}
        
		#endregion // Serialization relevant stuff
		/// <summary>
		/// Builds a temporary BaseRoofShape around the dormer from a rectangle whose first edge is
		/// the parent section's reference edge and whose depth is 5 in the edge's frame. An edge of
		/// length 4 gives local corners (0,0), (4,0), (4,5), (0,5), mapped through Mat34. Any
		/// exception, including one from a null dormer, is logged and yields null.
		/// </summary>
		BaseRoof GetParentRoof(BaseDormerShape baseDormer)
		{
			try
			{
				if (this.ParentSection == null)
                {
                    return null;
                }

                // Generate the outer polline of the roof 
				Poly3 PolyLine = new Poly3();
				Vector3 P1 = this.ParentSection.ReferenceEdge.p1;
				Vector3 P2 = this.ParentSection.ReferenceEdge.p2;
				Matrix34 Mat34 = Matrix34.FromTwoPoints(
					P1, P2
					);

				double Len = this.ParentSection.ReferenceEdge.Length;

				PolyLine.Points.Add(
					Mat34.MultPoint(new Vector3())
					);

				PolyLine.Points.Add(
					Mat34.MultPoint(new Vector3(Len, 0.0, 0.0))
					);

				PolyLine.Points.Add(
					Mat34.MultPoint(new Vector3(Len, 5.0, 0.0))
					);

				PolyLine.Points.Add(
					Mat34.MultPoint(new Vector3(0.0, 5.0, 0.0))
					);

				RoofShapeProperties props = baseDormer.ParentRoof.Properties.GetTypedObject(typeof(RoofShapeProperties)) as RoofShapeProperties;



                // Create parent roof
				BaseRoofShape theParentRoof = new BaseRoofShape(baseDormer.Document, baseDormer.ParentStory, PolyLine, props);

				baseDormer.ParentStory =
					theParentRoof.ParentStory = null;

                // Diese Section ist eine der 3 Dormer Sections
                BaseRoofSection firstSection = theParentRoof.Children[0] as BaseRoofSection;

				// The roof's first child must be a BaseRoofSection. Its shape structure is
				// replaced by the dormer's parent section, which must cast to BatiRoof.Section.
				firstSection.ChangeSectionShapeStructure(baseDormer.DormerProperties.ParentSection as Brivelin.AECPlus.BatiRoof.Section);

                //Versuchen Sie, die Steigung des hinteren Giebels einzustellen.
				var secColl = theParentRoof.FindChildren(typeof(BaseRoofSection), false);

				// Every section after the first gets the pitch of its last direct crease set to
				// π/2, a vertical face; a section where this fails is skipped silently.
				for (int i = 1; i < secColl.Count; i++)
				{
					try
					{

						var creaseCollOfBackSection = (secColl[i] as BaseRoofSection).FindChildren(typeof(BaseRoofCrease), false);
						(creaseCollOfBackSection[creaseCollOfBackSection.Count - 1] as BaseRoofCrease).CreaseProperties.Data.Pitch = Math.PI / 2;
					}
					catch
					{
					}
				}

				// Setze die Parent Roof Section
				baseDormer.ParentSection = firstSection.SectionProperties.Data;

                // Einbinden des Gauben in die Section
				firstSection.AddChildElement(baseDormer, false);

				// SetOpposides runs only when the dormer's properties are DormerShapeProperties,
				// and always before SetSectionCoordinates.
				DormerShapeProperties dsp = (baseDormer.DormerProperties as DormerShapeProperties);
				if (dsp != null)
				{
					//Setze die gegenuberliegende Section oder setze diese auf null.
					dsp.SetOpposides();
				}

				baseDormer.SetSectionCoordinates(firstSection);

				return theParentRoof;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}

		}
		/// <summary>
		/// If the dialog's Parent is not a BaseDormerShape, aDormer stays null and GetParentRoof
		/// returns null, so no preview is built. The edited values go into the clone, not into the
		/// parent dormer.
		/// </summary>
		BaseDormerShape CreatePreview()
		{
			try
			{
				BaseDormerShape aDormer = null;
				BaseDormerShape srcDormer = this.Parent as BaseDormerShape;


				if (srcDormer != null)
				{

					aDormer = (srcDormer.CloneWithChildren(null, true, null, true) as BaseDormerShape);

					aDormer.DormerProperties.CopyValuesFrom(this);


				}


				BaseRoofShape aRoof = this.GetParentRoof(aDormer) as BaseRoofShape;

				if (aRoof == null)
				{
					return null;
				}


				// Surfaces are rebuilt first, then the solid geometry; the resulting roof solids
				// are added to the dormer clone, which becomes the preview object.
				bool L_bOK = aRoof.RebuildSurfaces(true);
				aRoof.ConstructSolidGeometryEx(false, false);


				ISolidEnumerator L_enum = (aRoof as BConstructionalElement).Solids.GetEnumerator();
				{
					while (L_enum.MoveNext())
					{
						Solid aSolid = L_enum.Current;
						(aDormer as BConstructionalElement).Solids.Add(aSolid);

					}
				}

				this.PreviewObject = aDormer;

				this.Preview3D.Tag = this.PreviewObject;

				return this.PreviewObject as BaseDormerShape;



			}
			catch (Exception ex)
			{

				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				return null;
			}

		}

		/// <summary>
		/// Acts only when a Preview3D control exists: the scene is cleared, the new clone's
		/// visualization is added and the view is fitted with ShowAll.
		/// </summary>
		public override void CreatePreviewObject()
		{
			try
			{
				if (this.Preview3D != null)
				{
					//Create Preview Object.
					BaseDormerShape aDormer = CreatePreview();

					if (aDormer == null)
					{
						return;
					}

					//Clear preview window.
					this.Preview3D.Scene.ClearScene();

					//Add visualization object to the 3d control
					this.Preview3D.Scene.AddObject((aDormer as BConstructionalElement).CreateVisualizationObject());
					//Fit to scene
					this.Preview3D.ShowAll();
				}
			}
			catch (Exception L_ex)
			{
				Logging.Log(null, L_ex.StackTrace, LoggingType.Error);
			}
		}





		/// <summary>
		/// Same rebuild as CreatePreviewObject, but it ends with Refresh instead of ShowAll.
		/// </summary>
		public override void UpdatePreviewObject(
			CyDialogChangeEventArgs eventArgs
		)
		{
			try
			{
				if (this.Preview3D != null)
				{
					BaseDormerShape aDormer = CreatePreview();

					if (aDormer == null)
					{
						return;
					}

					this.Preview3D.Scene.ClearScene();

					this.Preview3D.Scene.AddObject((aDormer as BConstructionalElement).CreateVisualizationObject());

					this.Preview3D.Refresh();
				}
			}
			catch (Exception L_ex)
			{
				Logging.Log(null, L_ex.StackTrace, LoggingType.Error);
			}

		}

		/// <summary>
		/// ClearBuffer runs first so RoofSections re-reads the sections before they are counted.
		/// Only with exactly three sections are SecLeft and SecRight linked to each other;
		/// otherwise no OppositeSection changes.
		/// </summary>
		protected override void SetOpposides()
		{
			this.ClearBuffer();
			if (this.RoofSections.Count == 3)
			{
				this.SecLeft.OppositeSection =
					this.SecRight;

				this.SecRight.OppositeSection =
					this.SecLeft;

			}


		}
		/// <summary>
		/// Cached section data of the parent dormer; when it is null or empty, the next
		/// RoofSections read rebuilds it.
		/// </summary>
		RoofSectionList theSectionList;

		public void ClearBuffer()
		{
			this.theSectionList = null;
		}
		#region RoofSections
		/// <summary>
		/// While cursoring, TemplateRoofSections is returned and the cache is left alone. Otherwise
		/// the cache is filled once from the parent dormer's direct BaseRoofSection children and
		/// reused until ClearBuffer. If none are found, the template is returned and the empty
		/// cache makes the next read try again.
		/// </summary>
		public override RoofSectionList RoofSections
		{
			get
			{


				if (this.IsCursoring)
				{
					return TemplateRoofSections;
				}


				if (theSectionList == null)
				{
					theSectionList = new RoofSectionList();
				}


				if (theSectionList.Count < 1)
				{
					BaseDormerShape aBDormerShape = this.Parent as BaseDormerShape;
					if (aBDormerShape != null)
					{
						foreach (BaseRoofSection aBaseRoofSection in aBDormerShape.FindChildren(typeof(BaseRoofSection), false))
						{
							theSectionList.Add(aBaseRoofSection.SectionProperties.Data);
						}
					}

					if (theSectionList.Count < 1)
					{
						return TemplateRoofSections;
					}
				}





				return theSectionList;

			}
		}

		#endregion
		bool mCursoring;
		public bool IsCursoring
		{
			get
			{
				return this.mCursoring;
			}
			set
			{
				this.mCursoring = value;
			}
		}
	}
	#endregion // DormerShapeProperties
}
