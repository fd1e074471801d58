/*
 * Groups roof shapes under one element and merges their geometry so that roofs which meet trim
 * each other's surfaces. RebuildSurfaces drives the merge in three stages. First, each child roof
 * rebuilds its own creases. Next, CalculateLayer builds one cutting solid per roof with
 * FindIntersetionSolidEx2 and unions them. Finally, Adjust trims every recorded crease against
 * that union, and reflex corners are patched afterwards. The temp lists and the progressDialog
 * field are state shared by these private steps, so the crease list must be reset before the solid
 * builders append to it, because Adjust indexes into it. RebuildTree and ReplaceRoofInDocument
 * wrap surface merge, solid construction and wall updates in view and clipping toggles that their
 * finally blocks undo.
 */
using System.Runtime.Serialization;
using System;
using System.ComponentModel;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath.Geo2D;
using GarmeZo;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyNcStruct;
using Brivelin.CySolid;
using Brivelin.MeltaBex;
using Brivelin.CySolid.Collections;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyMath.Geo3D;
using SL = A.SL;

namespace Brivelin.AECPlus.Elements.Roof
{
	/// <summary>
	/// Container element whose children are roof shapes. AddChildElement throws for any other
	/// element type, and ConstructSolidGeometryEx casts every child to BaseRoof.
	/// </summary>
	[Serializable()]
	public class BaseRoofMergeGroup : AECElement, IAECTreeElement, ICloneable

	{
		/// <summary>
		/// Carries the inputs of ReplaceRoofInDocument: the roof being replaced, which must already
		/// be a child of the group, and its replacement. It also says whether merged surfaces are
		/// recomputed and whether the old roof is removed instead of taking over the new geometry.
		/// </summary>
		public class DocumentReplaceParameter
		{
			public Brivelin.AECPlus.Elements.Roof.BaseRoofShape oldRoof;
			public Brivelin.AECPlus.Elements.Roof.BaseRoofShape newRoof;
			public bool computeSurfaces;
			public bool removeOldRoof;

			public DocumentReplaceParameter()
			{
			}
			/// <summary>
			/// Copies all four fields one by one; the roof references are shared with the source
			/// parameter, not cloned.
			/// </summary>
			public DocumentReplaceParameter
			(
				Brivelin.AECPlus.Elements.Roof.BaseRoofMergeGroup.DocumentReplaceParameter src
			)
			{
				oldRoof = src.oldRoof;
				newRoof = src.newRoof;
				computeSurfaces = src.computeSurfaces;
				removeOldRoof = src.removeOldRoof;
			}
			/// <summary>
			/// removeOldRoof stays at its default of false here, so ReplaceRoofInDocument calls
			/// ReplaceRoof on the old roof instead of removing it.
			/// </summary>
			public DocumentReplaceParameter
			(
				Brivelin.AECPlus.Elements.Roof.BaseRoofShape oldRoof,
				Brivelin.AECPlus.Elements.Roof.BaseRoofShape newRoof,
				bool computeSurfaces
			)
			{
				this.oldRoof = oldRoof;
				this.newRoof = newRoof;
				this.computeSurfaces = computeSurfaces;
			}
		}

		/// <summary>
		/// Wraps one surface edge whose two end heights differ, as collected by
		/// RecalcRoofInLayersEx. _Visited is set on the edge once it is handled and on its
		/// neighbour edge too, so the pair is not processed a second time.
		/// </summary>
		private class _RoofSurfaceWithHole
		{
			public GarmeZoEdge _OldEdge;
			public bool _Visited;

			public _RoofSurfaceWithHole
			(
				GarmeZoEdge oldEdge
			)
			{
				this._OldEdge = oldEdge;
			}
		}

		private Brivelin.CyAEC.Model.BStory parentStory;
		/// <summary>
		/// One entry per crease that had roof surfaces, appended by the FindIntersetionSolid
		/// methods. Its 1-based position is the material number given to that crease's cutting
		/// solid, so Adjust(i) must read entry i with material i + 1.
		/// </summary>
		private List<_RoofCreaseConnection> tempCreaseConnectionList;
		/// <summary>
		/// Surfaces to re-cut at uneven corner edges, each paired with the solids to subtract;
		/// filled by AddChangeSolid and consumed at the end of RecalcRoofInLayersEx.
		/// </summary>
		private List<_RoofCreaseConnection> tempChangedSurfaceList;
		/// <summary>
		/// Cache for CreateLayer: every help element stored here holds, in its Tag, a
		/// RoofsStyleDictionary of merged layers, one per roof. RebuildSurfaces replaces it with an
		/// empty list.
		/// </summary>
		private List<Brivelin.CyAEC.Elements.Roof.RoofSolidHelpElement> tempRoofSolidList;

		/// <summary>
		/// Shared by the RebuildSurfaces helpers and ConstructSolidGeometryEx; null means no
		/// dialog, and every helper checks it before advancing the bar.
		/// </summary>
		CyProgressDialog progressDialog = null;

		public
			BaseRoofMergeGroup
			(
				Document doc,
				Brivelin.CyAEC.Model.BStory story
			)
			: base(doc)
		{
			this.ParentStory = story;
		}
		/// <summary>
		/// Used by Clone and CloneWithChildren; the body adds nothing beyond the base copy, so
		/// child roofs are attached by CloneWithChildren.
		/// </summary>
		public
			BaseRoofMergeGroup
			(
				BaseRoofMergeGroup source
			)
			: base(source)
		{
		}
		protected BaseRoofMergeGroup
			(
				SerializationInfo info,
				StreamingContext context
			)
			: base(info, context)
		{
		}
		/// <summary>
		/// Writes no fields of its own beyond what the base class stores.
		/// </summary>
		public override void
			GetObjectData
			(
				SerializationInfo info,
				StreamingContext context
			)
		{
			base.GetObjectData(info, context);

		}
		//
		public override object Clone()
		{
			// The copy gets a new Guid so it does not share its identity with the source element.
			BaseRoofMergeGroup tmpEle = new BaseRoofMergeGroup(this);
			tmpEle.objectGuid = Guid.NewGuid();
			return tmpEle;
		}
		//
		public override object CloneUndo()
		{
			// Reuses this class's CloneWithChildren with no type filter and no stop type,
			// recursively, so the undo copy also carries cloned child roofs.
			BaseRoofMergeGroup ele1 = base.CloneWithChildren
				(
				null,
				true,
				null,
				true
				) as BaseRoofMergeGroup;

			return ele1;
		}
		//
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// A group with no solids has nothing to draw, so the base representation is skipped;
			// the 3D override below does the same.
			if (this.solids.Count < 1)
			{
				return;
			}
			base.Insert2DRep(viewMan);
		}
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			if (this.solids.Count < 1)
			{
				return;
			}
			base.Insert3DRep(viewMan);
		}

		public override int
			AddChildElement
			(
				IAECElement childElement,
				bool undoRedo
			)
		{
			// Only roof shapes may join the group; anything else raises an exception with a
			// localized message.
			if (childElement is BaseRoofShape)
			{
				return base.AddChildElement(childElement, undoRedo);
			}
			throw new Exception(SL.L(210500));
		}
		//
		public override void ConstructSolidGeometry()
		{
			ConstructSolidGeometryEx(false);
		}
		//
		public override void OnReconstructSolidGeometry()
		{

			// Solids are rebuilt only when the merge succeeded; RebuildSurfaces returns false
			// after logging an exception.
			if (this.RebuildSurfaces(true, false))
			{
				this.ConstructSolidGeometryEx(false);
			}
		}
		//
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}
		//
		public override AECElement
			CloneWithChildren
			(
				Brivelin.CyCore.Collections.TypeList types,
				bool recursive,
				Type recursiveStop,
				bool guidsBeOver
			)
		{
			BaseRoofMergeGroup ele1 = new BaseRoofMergeGroup(this);

			// With recursive false the copy has no children at all. Roof shape clones take
			// Document and ParentStory from the source child, and every clone is added without
			// undo recording.
			if (recursive)
			{
				foreach (AECElement child in this.Children)
				{
					BaseRoofShape baseroof = child as BaseRoofShape;
					if (null != baseroof)
					{
						BaseRoofShape childClone = baseroof.CloneWithChildren
							(
							types,
							recursive,
							recursiveStop,
							guidsBeOver
							) as BaseRoofShape;

						childClone.Document = baseroof.Document;
						childClone.ParentStory = baseroof.ParentStory;
						ele1.AddChildElement(childClone, false);
					}
					else
					{
						AECElement childClone = child.CloneWithChildren
						(
						types,
						recursive,
						recursiveStop,
						guidsBeOver
						);
						childClone.Document = child.Document;
						int result = ele1.AddChildElement(childClone, false);
					}
				}
			}
			return ele1;
		}
		//
		public override string GetTypeName(TypeNameCase nameCase) {
			// Every case yields the same localized string, so the name does not depend on the
			// requested case.
			switch (nameCase) {
			case TypeNameCase.Lower:				
				return ResourceHelper.GetString(SL.L(196209));
			case TypeNameCase.Capitalized:
				return ResourceHelper.GetString(SL.L(196209));
			case TypeNameCase.Normal:
				return ResourceHelper.GetString(SL.L(196209));
			default:				
				return ResourceHelper.GetString(SL.L(196209));
			}
		}

		public override void
			UpdateModified
			(
				BaseObjectEventArgs eventArgs
			)
		{
			// A failure in the base update is logged and ends the call, so the roof-shape branch
			// below runs only after a successful base update.
			try
			{
				base.UpdateModified(eventArgs);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return;
			}


			try
			{
				if (eventArgs.Sender is BaseRoofShape)
				{
					switch (eventArgs.Description)
					{
					case BaseObjectEventDescription.SetValue:
					case BaseObjectEventDescription.DataAdded:
					case BaseObjectEventDescription.DataRemoved:
					case BaseObjectEventDescription.PropertyChanged:
					case BaseObjectEventDescription.ConstructSolidGeometry:
						{
							bool result = eventArgs.Reactive;
							break;
						}
					}
				}
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}

		}
		//
		public override void InitDelegates(TreeMutationReason reason)
		{
			base.InitDelegates(reason);
		}
		//
		public override void
			UpdateTree
			(
				Document.UndoMode undoMode,
				object updateData,
				bool reactive,
				bool replace,
				bool sendEvents
			)
		{
			base.UpdateTree(undoMode, updateData, reactive, replace, sendEvents);
		}


		public virtual void RebuildTree(AECElement sender, object data)
		{
			// These flags record what this call switched off, so the finally block re-enables only
			// that and leaves state set by callers untouched.
			bool enableClipping = false;
			bool disableViewMan = false;

			CyProgressDialog progressdlg = null;

			// Clears the dormer tool's cached roof surfaces before the merged surfaces are
			// recomputed.
			DormerToolBase.ClearRoofSurfaceBuffer();

			try
			{
				enableClipping = AECManager.DisableClipping();
				disableViewMan = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.None);

				// data may be a beam area, which is rebuilt first, or a child roof shape whose
				// buffered roof is restored below.
				BaseBeamArea beamA = data as BaseBeamArea;
				if (null != beamA)
				{
					beamA.RebuildTree(null, null);
				}

				BaseRoofShape oldbuf = null;
				BaseRoofShape br = data as BaseRoofShape;
				if (null != br)
				{
					// A buffer is used only when the roof is a child of this group; after
					// ReplaceRoof applies it, the buffer is cleared so it is applied once.
					if (this.Children.IndexOf(br) >= 0)
					{
						oldbuf = br.ShapeProps.TheRoofBuffer;
					}
				}

				if (null != oldbuf)
				{
					br.ReplaceRoof(oldbuf, false);
					br.ShapeProps.TheRoofBuffer = null;
				}


				progressdlg = new CyProgressDialog();
				progressdlg.Text = ResourceHelper.GetString(SL.L(196449));
				progressdlg.OverallText = ResourceHelper.GetString(SL.L(196880));
				progressdlg.ShowBothBars = false;
				progressdlg.Show(Brivelin.CyCore.Application.MDIWindow);

				// Six overall steps; the order matters because ConstructSolidGeometryEx builds
				// solids from the surfaces RebuildSurfaces has just merged, and walls are updated
				// last.
				progressdlg.OverallMaximum = 6;
				progressdlg.OverallText = ResourceHelper.GetString(SL.L(196394));
				progressdlg.OverallValue++;
				this.RebuildSurfaces(true, false);

				progressdlg.OverallValue++;
				progressdlg.OverallText = ResourceHelper.GetString(SL.L(197016));
				progressdlg.OverallValue++;
				this.ConstructSolidGeometryEx(false);
				progressdlg.OverallValue++;

				progressdlg.OverallText = ResourceHelper.GetString(SL.L(195547));
				progressdlg.OverallValue++;
				ModifyWalls();

				progressdlg.OverallValue++;

			}

			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return;

			}
			finally
			{
				if (enableClipping)
				{
					AECManager.EnableClipping();
				}
				if (disableViewMan)
				{
					this.Document.EnableAllViewMans(true);
				}
				if (null != progressdlg)
				{
					progressdlg.Close();
					progressdlg = null;
				}
			}
		}
		/// <summary>
		/// Updates every BaseWall found among the group's descendants, searching recursively,
		/// without undo. Returns true when at least one wall was found, and false when none exist
		/// or an exception was logged. It toggles clipping itself, so it also works when called
		/// outside RebuildTree.
		/// </summary>
		private bool ModifyWalls()
		{
			bool enableClipping = false;
			try
			{
				enableClipping = AECManager.DisableClipping();
				BaseObjectCollList bWallList = this.FindChildren(typeof(BaseWall), true);
				if (bWallList.Count > 0)
				{
					foreach (IBaseObject iObj in bWallList)
					{
						AECManager.UpdateOneWall(iObj as BaseWall, false);
					}
				}
				return bWallList.Count > 0;
			}
			catch (Exception eX)
			{
				Logging.Log(this, eX.StackTrace, LoggingType.Error);
				return false;
			}
			finally
			{
				if (enableClipping)
				{
					AECManager.EnableClipping();
				}
			}
		}
		/// <summary>
		/// Replaces one child roof, then redoes the whole pipeline. The group is taken out of the
		/// document, the old roof is removed or given the new geometry, surfaces are optionally
		/// merged again, solids are rebuilt, and the group is reinserted into its previous foil.
		/// Returns false for a null parameter or any logged exception; walls are updated at the
		/// end.
		/// </summary>
		public bool ReplaceRoofInDocument
		(
			Brivelin.AECPlus.Elements.Roof.BaseRoofMergeGroup.DocumentReplaceParameter para
		)
		{
			if (null == para)
			{
				return false;
			}
			CyProgressDialog progressdlg = null;
			bool busy = false;
			try
			{
				BaseRoofShape oldRoof = null;

				// oldRoof is set only when both roofs are given. An old roof that is not a child
				// throws, and that is caught below and returns false. With newRoof null, no roof
				// is touched and the group is only rebuilt.
				if (para.newRoof != null)
				{
					if (para.oldRoof != null)
					{
						if (this.Children.IndexOf(para.oldRoof) < 0)
						{
							throw new Exception(SL.L(210539));
						}
						else
						{
							oldRoof = para.oldRoof;
						}
					}
				}

				progressdlg = new CyProgressDialog();
				progressdlg.Text = ResourceHelper.GetString(SL.L(197016));
				progressdlg.OverallText = ResourceHelper.GetString(SL.L(196880));
				progressdlg.ShowBothBars = false;
				progressdlg.Show(Brivelin.CyCore.Application.MDIWindow);

				int progressCount = 9;
				progressdlg.OverallMaximum = progressCount;
				// busy records whether view managers were disabled here, so finally re-enables
				// them only in that case.
				busy = BatiUtils.GetDisableAllViewMans(this.Document);
				progressdlg.OverallValue++;
				// The foil is read before the tree leaves the document and is passed to
				// InsertTreeToDocument, so the group returns to the same foil.
				BFoil foil = this.Foil;


				this.RemoveTreeFromDocument(TreeArgs.defaultTreeArgs);
				progressdlg.OverallValue++;
				if (null != oldRoof)
				{
					// Removal drops the old roof from the group; otherwise the old roof object
					// stays a child and takes the new roof's data through ReplaceRoof.
					if (para.removeOldRoof)
					{
						this.RemoveChildElement(para.oldRoof, false);
					}
					else
					{
						oldRoof.ReplaceRoof(para.newRoof, false);
					}
				}

				// With computeSurfaces false, solids are built from the existing, unmerged-again
				// surfaces.
				if (para.computeSurfaces)
				{
					progressdlg.OverallText = ResourceHelper.GetString(SL.L(195429));
					progressdlg.OverallValue++;
					this.RebuildSurfaces(true, false);
					progressdlg.OverallValue++;
				}

				progressdlg.OverallText = ResourceHelper.GetString(SL.L(196244));
				progressdlg.OverallValue++;
				this.ConstructSolidGeometryEx(false);
				progressdlg.OverallValue++;
				progressdlg.OverallText = ResourceHelper.GetString(SL.L(195484));
				progressdlg.OverallValue++;
				this.InsertTreeToDocument(TreeArgs.defaultTreeArgs, foil, true);
				progressdlg.OverallValue++;

				progressdlg.OverallText = ResourceHelper.GetString(SL.L(195547));
				progressdlg.OverallValue++;
				bool changed = ModifyWalls();
				progressdlg.OverallValue++;
				progressdlg.OverallValue++;
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
			finally
			{
				if (busy)
				{
					this.Document.EnableAllViewMans(true);
				}
				if (null != progressdlg)
				{
					progressdlg.Close();
					progressdlg = null;
				}
			}
		}
		/// <summary>
		/// Builds each child's solid in child order. Any exception is logged and stops the loop, so
		/// later children keep their previous solids. With showProgress, the bar has one step per
		/// child.
		/// </summary>
		public void ConstructSolidGeometryEx(bool showProgress)
		{
			try
			{
				progressDialog = null;
				if (showProgress)
				{
					progressDialog = new CyProgressDialog();
					progressDialog.Text = ResourceHelper.GetString(SL.L(196449));
					progressDialog.OverallText = ResourceHelper.GetString(SL.L(196244));
					progressDialog.ShowBothBars = false;
					progressDialog.Show(Brivelin.CyCore.Application.MDIWindow);
					progressDialog.OverallMaximum = this.Children.Count;
				}

				// The foreach casts every child to BaseRoof, so a child of another type throws
				// here and is logged.
				foreach (BaseRoof br in this.Children)
				{
					br.ConstructSolidGeometry();
					if (null != progressDialog)
					{
						progressDialog.OverallValue++;
					}
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
			finally
			{
				if (null != progressDialog)
				{
					progressDialog.Close();
					progressDialog = null;
				}
			}
		}

		/// <summary>
		/// Sets the bar length for RebuildSurfaces: one preparation step plus two per child, or
		/// three plus two per child when all layers are merged. For example, three roofs give 7
		/// steps, or 9 with allLayers.
		/// </summary>
		private void PrepareProgressDialog(bool allLayers, bool showProgress)
		{
			progressDialog = null;
			if (showProgress)
			{
				progressDialog = new CyProgressDialog();
				progressDialog.Text = ResourceHelper.GetString(SL.L(196449));
				progressDialog.OverallText = ResourceHelper.GetString(SL.L(210620));
				progressDialog.ShowBothBars = false;
				progressDialog.Show(Brivelin.CyCore.Application.MDIWindow);

				//1 prepare
				//children
				//2 creases
				//children
				progressDialog.OverallMaximum = 1 + this.Children.Count * 2;
				if (allLayers)
				{
					progressDialog.OverallMaximum = 3 + this.Children.Count * 2;
				}
			}
		}
		private void SetProgressDialog()
		{
			if (null != progressDialog)
			{
				progressDialog.OverallText = ResourceHelper.GetString(SL.L(196394));
			}
		}
		/// <summary>
		/// Merges the roof surfaces of all children. The bottom layer list holds the Roof of each
		/// child whose own rebuild succeeded. With allLayers, the cladding bottom and cladding top
		/// of every roof element are merged in two further separate passes, so layers at different
		/// levels only cut each other within their own pass. Returns false after logging an
		/// exception, and the dialog is closed in every case.
		/// </summary>
		public bool RebuildSurfaces
		(
			bool allLayers,
			bool showProgress
		)
		{
			try
			{
				// Resetting the list drops CreateLayer's cached layers, which were computed from
				// the surfaces about to change.
				tempRoofSolidList = new List<RoofSolidHelpElement>();
				PrepareProgressDialog(allLayers, showProgress);

				List<GarmeZoStyle> bottomlayers = RebuildCreasesAndSurfaces(allLayers);

				SetProgressDialog();

				CalculateLayer(bottomlayers);

				if (allLayers)
				{
					List<AECRoofElement> rlist = GetRoofList();
					List<GarmeZoStyle> middleLayers = new List<GarmeZoStyle>();
					foreach (AECRoofElement baseroof in rlist)
					{
						middleLayers.Add(baseroof.RoofCladdingBottom);
					}

					CalculateLayer(middleLayers);

					List<GarmeZoStyle> upLayers = new List<GarmeZoStyle>();
					foreach (AECRoofElement baseroof in rlist)
					{
						upLayers.Add(baseroof.RoofCladdingTop);
					}
					CalculateLayer(upLayers);
				}

				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
			finally
			{
				if (progressDialog != null)
				{
					progressDialog.Close();
					progressDialog = null;
				}
			}

		}

		/// <summary>
		/// Returns the merged offset layer for one roof, described by helpEle. The first cached
		/// help element for which TestCreate returns false is reused; otherwise ComputeMergedRoof
		/// builds layers for all roofs, and helpEle is cached with them in its Tag. Returns null
		/// when the roof is not a roof child of this group, or on error.
		/// </summary>
		public GarmeZoStyle CreateLayer
		(
			AECRoofElement baseRoofEle,
			RoofSolidHelpElement helpEle
		)
		{
			try
			{
				GarmeZoStyle result = null;
				// With no cache yet, a full rebuild with progress runs first; RebuildSurfaces
				// assigns the list before any step that can fail.
				if (tempRoofSolidList == null)
				{
					RebuildSurfaces(true, true);
				}

				if (tempRoofSolidList == null)
				{
					return null;
				}
				// The position among roof children selects the entry, because ComputeMergedRoof
				// yields one layer per roof in GetRoofList order. For example, the third roof
				// child reads entry 2.
				int index = GetRoofList().IndexOf(baseRoofEle);
				if (index < 0)
				{
					return null;
				}


				RoofSolidHelpElement labellED = null;
				foreach (RoofSolidHelpElement ele in tempRoofSolidList)
				{
					if (!RoofSolidHelpElement.TestCreate(helpEle, ele))
					{
						labellED = ele;
						break;
					}
				}
				if (null != labellED)
				{
					RoofsStyleDictionary dic = labellED.Tag as RoofsStyleDictionary;
					if (null != dic.RoofList)
					{
						if (null != dic.RoofList[index])
						{
							result = dic.RoofList[index];
						}
					}
				}
				else
				{
					RoofsStyleDictionary newList = new RoofsStyleDictionary(this.ComputeMergedRoof(helpEle));
					if (null != newList)
					{
						if (null != newList.RoofList)
						{
							helpEle.Tag = newList;
							tempRoofSolidList.Add(helpEle);
							result = newList.RoofList[index];
						}
					}
				}


				return result;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}
		/// <summary>
		/// Builds one offset layer per roof at helpEle.distance with helpEle.layerProps. Each layer
		/// is tagged with its roof, because FindIntersetionSolidEx2 reads the cutter flag through
		/// BaseObjectReference. All layers are then merged together, and null is returned on error.
		/// </summary>
		private List<GarmeZoStyle> ComputeMergedRoof
		(
			RoofSolidHelpElement helpEle
		)
		{
			try
			{
				List<AECRoofElement> rlist = GetRoofList();
				List<GarmeZoStyle> newList = new List<GarmeZoStyle>();
				foreach (AECRoofElement baseroof in rlist)
				{
					GarmeZoStyle newroof = GarmeZoStyle.CreateLayer
						(
						baseroof.Roof,
						helpEle.distance,
						helpEle.layerProps
						);
					newroof.BaseObjectReference = baseroof;
					newList.Add(newroof);
				}
				CalculateLayer(newList);
				return newList;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Uncached counterpart of CreateLayer: it recomputes the merged layers of every roof on
		/// each call and returns the one at the roof's index. If ComputeMergedRoof returns null,
		/// the indexing throws, and that is caught and returns null.
		/// </summary>
		public GarmeZoStyle ComputeLayer
		(
			AECRoofElement baseRoofEle,
			RoofSolidHelpElement helpEle
		)
		{
			try
			{
				int index = GetRoofList().IndexOf(baseRoofEle);
				if (index < 0)
				{
					return null;
				}
				return ComputeMergedRoof(helpEle)[index];
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		public BStory ParentStory
		{
			get
			{
				return this.parentStory;
			}
			set
			{
				this.parentStory = value;
			}
		}

		/// <summary>
		/// Keeps the roof-element children in child order; this order defines the indices used by
		/// CreateLayer, ComputeLayer and ComputeMergedRoof.
		/// </summary>
		private List<AECRoofElement> GetRoofList()
		{

			List<AECRoofElement> result = new List<AECRoofElement>();
			foreach (AECElement child in this.Children)
			{
				AECRoofElement baseroof = child as AECRoofElement;
				if (null != baseroof)
				{
					result.Add(baseroof);
				}
			}
			return result;
		}
		/// <summary>
		/// A roof whose own surface rebuild fails is left out of the merge, but it still advances
		/// the progress bar.
		/// </summary>
		private List<GarmeZoStyle> RebuildCreasesAndSurfaces
		(
			bool allLayers
		)
		{
			List<GarmeZoStyle> list = new List<GarmeZoStyle>();
			foreach (AECRoofElement baseroof in GetRoofList())
			{
				if (baseroof.RebuildSurfaces(allLayers))
				{
					list.Add(baseroof.Roof);
				}
				if (null != progressDialog)
				{
					progressDialog.OverallValue++;
				}
			}
			return list;
		}
		/// <summary>
		/// Collects the surfaces of one crease whose crease data is a RoofCrease and that do not
		/// come from a dormer. The ParentSection test is on the crease itself, so a crease without
		/// a section yields an empty list.
		/// </summary>
		public Poly3List GetRoofPolygons0(GarmeZoCreaseBase crease)
		{
			Poly3List polys = new Poly3List();

			for (int i = 0; i < crease.GetSurfaceCount(); i++)
			{
				GarmeZoSurface surface = crease.GetSurface(i);
				if (surface.Crease.CreaseDataReference is RoofCrease)
				{
					if (crease.ParentSection != null && !surface.IsFromDormer)
					{
						polys.Add(surface);
					}
				}
			}
			return polys;
		}

		/// <summary>
		/// Builds a box along a section's base line, in that line's frame: 20 beyond each end, the
		/// overhang plus 20 deep on the negative y side, and from 21 below the roof's lowest point
		/// up to the eaves height. For example, a 500 long line with overhang 30, eaves 300 and
		/// roof min z 100 gives extents (540, 50, 221) starting at z 79.
		/// </summary>
		private Solid GetComputingSolid
		(
			GarmeZoStyle theRoof,
			GarmeZoSection section
		)
		{
			try
			{
				GarmeZoCreaseBase crease = (GarmeZoCreaseBase)section.GetCrease(0);

				double height = crease.EavesHeight;
				if (crease.EavesDragPoints != null)
				{
					int count = crease.EavesDragPoints.Count;

				}
				double altitude = theRoof.Min.z - 20 - 1;
				// When the roof bottom lies above the eaves, the base is moved to one below the
				// eaves, so the box keeps a height of 1.
				if (altitude > height) altitude = height - 1;
				double inflate = 20;
				double num = crease.Overhang + 20;
				double num2 = height - altitude;

				Line3 line = new Line3(section.BaseLine);
				Vector3 vector = line.p2 - line.p1;
				Vector3 ext = new Vector3(inflate * 2 + vector.Length, num, num2);

				Solid solid = new Solid();
				solid.Box(ext);

				Matrix34 transform = Matrix34.Translation(-inflate, -num, altitude) * Matrix34.FromTwoPoints(line.p1, line.p2);
				solid.Transform(new Matrix4(transform));
				return solid;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// For every section whose first crease is not a verge, unions the surface cutting solids
		/// of all its creases, subtracts the eaves box of the section, and adds the result to the
		/// roof's solid. Each crease with surfaces is recorded in tempCreaseConnectionList and gets
		/// its list position as material number.
		/// </summary>
		private Solid FindIntersetionSolidEx(GarmeZoStyle theRoof)
		{
			try
			{
				Solid solid = new Solid();
				for (int i = 0; i < theRoof.GetSectionCount(); i++)
				{
					GarmeZoSection section = theRoof.GetSection(i);
					if (!((GarmeZoCreaseBase)section.GetCrease(0)).IsVerge)//don't consider it
					{
						Solid solid2 = new Solid();
						for (int j = 0; j < section.GetCreaseCount(); j++)
						{
							Solid solid3 = new Solid();
							GarmeZoCreaseBase crease = (GarmeZoCreaseBase)section.GetCrease(j);
							Poly3List polyList = GetRoofPolygons0(crease);
							if (polyList.Count > 0)
							{
								_RoofCreaseConnection roofCreaseConnection = new _RoofCreaseConnection(section, crease, null);
								tempCreaseConnectionList.Add(roofCreaseConnection);
								int number = tempCreaseConnectionList.Count;

								foreach (GarmeZoSurface surface in polyList)
								{
									Solid surface2 = AECRoofElement.CreateRoofsurfaceInvertSolid(false, theRoof, surface, number, 0);
									if (null != surface2)
									{
										solid3 = Solid.Union(solid3, surface2);
									}
								}

								solid2 = Solid.Union(solid2, solid3);
							}
						}

						Solid src = GetComputingSolid(theRoof, section);
						if (null != src)
						{
							solid2.Difference(src);
						}
						solid.Union(solid2);
					}
				}

				return solid;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}
		/// <summary>
		/// Copies the inner contours of roofPoly, from index 1 up, into the surface as holes;
		/// contour 0 is the outer boundary that callers set separately. With first true, existing
		/// holes are cleared beforehand; otherwise new holes are appended.
		/// </summary>
		private void NewMethod
		(
			GarmeZoSurface surface,
			Brivelin.CyMath.Geo3D.Poly3Ex roofPoly,
			bool first
		)
		{
			if (first)
			{
				if (null != surface.Holes)
				{
					surface.Holes.Clear();
				}
			}

			if (roofPoly.Contours.Count > 1)
			{
				Plane surfacePlane = surface.GetPolygonPlane();
				for (int i = 1; i < roofPoly.Contours.Count; i++)
				{
					Plane holePlane = roofPoly[i].GetPolygonPlane();
					// A hole whose plane faces nearly opposite to the surface, with a dot product
					// below -0.9, is reversed. For example, normals (0,0,1) and (0,0,-1) give -1,
					// so that hole is flipped.
					if (Vector3.DotProduct(surfacePlane.Normal, holePlane.Normal) < -0.9)
					{
						roofPoly[i].Revert();
					}

					GarmeZoSurface holesur = new GarmeZoSurface();
					holesur.SetCoordinates(roofPoly[i]);
					surface.AddHole(holesur);
				}
			}
		}

		/// <summary>
		/// Currently identical to CalculateLayer.
		/// </summary>
		private void QuickCalculateLayer(List<GarmeZoStyle> layers)
		{
			CalculateLayer(layers);
		}

		private Solid GetFirstCreaseComputingSolid
		(
			GarmeZoStyle theRoof,
			GarmeZoSection section
		)
		{
			return GetComputingSolid(theRoof, section, 0);
		}

		/// <summary>
		/// Same box as the two-argument overload, but it reaches from 21 below the roof's lowest
		/// point to 1 above its highest point. For example, min z 100 and max z 400 give a box from
		/// z 79 with height 322.
		/// </summary>
		private Solid GetComputingSolid
		(
			GarmeZoStyle theRoof,
			GarmeZoSection section,
			int creaseIndex
		)
		{
			try
			{
				GarmeZoCreaseBase crease = (GarmeZoCreaseBase)section.GetCrease(creaseIndex);

				double height = theRoof.Max.z + 1;
				double altitude = theRoof.Min.z - 20 - 1;
				if (altitude > height)
				{
					altitude = height - 1;
				}
				double inflate = 20;
				double num = crease.Overhang + 20;
				double num2 = height - altitude;

				Line3 line = new Line3(section.BaseLine);
				Vector3 vector = line.p2 - line.p1;
				Vector3 ext = new Vector3(inflate * 2 + vector.Length, num, num2);

				Solid solid = new Solid();
				solid.Box(ext);
				double offsetVertical = 0.0;
				// For a later crease, the box is shifted in y by the x coordinate of the
				// intersection of the previous and current rafter lines, so it starts where this
				// crease begins; with no intersection the shift stays 0.
				if (creaseIndex > 0)
				{
					Line2 lastLine = section.GetCrease(creaseIndex - 1).GetRafterLine();
					Line2 currLine = crease.GetRafterLine();

					IntersectionResult result = lastLine.Intersection(currLine);
					if (result.IsIntersecting)
					{
						if (result.Intersection2 != null)
						{
							offsetVertical = result.Intersection2.x;
						}
					}

				}
				Matrix34 transform = Matrix34.Translation(-inflate, -num + offsetVertical, altitude) * Matrix34.FromTwoPoints(line.p1, line.p2);
				solid.Transform(new Matrix4(transform));
				return solid;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Returns the eaves box for a verge section only when its overhang is at least 0.001, and
		/// neither neighbour's base-line end touches this base line within 0.01. Neighbour indices
		/// wrap around, so for section 0 of 4 the previous section is 3 and the next is 1.
		/// </summary>
		private Solid GetVergeComputingSolid(int section, GarmeZoStyle theRoof)
		{
			try
			{
				GarmeZoSection curSection = theRoof.GetSection(section);
				GarmeZoCreaseBase crease = (GarmeZoCreaseBase)curSection.GetCrease(0);
				if (!(crease).IsVerge)
				{
					return null;
				}
				//check if there has intersection
				if (crease.Overhang < 0.001)
				{
					return null;
				}

				int nextIndex = section + 1;
				int scIndex = section - 1;
				int sectionCount = theRoof.GetSectionCount();
				if (nextIndex >= sectionCount)
				{
					nextIndex = 0;
				}
				if (scIndex < 0)
				{
					scIndex = sectionCount - 1;
				}
				GarmeZoSection nextSection = theRoof.GetSection(nextIndex);
				GarmeZoSection scSection = theRoof.GetSection(scIndex);
				double dis1 = curSection.BaseLine.GetDistanceTo(scSection.BaseLine.p1);
				double dis2 = curSection.BaseLine.GetDistanceTo(nextSection.BaseLine.p2);
				if (dis1 < 0.01 || dis2 < 0.01)
				{
					return null;
				}
				return GetComputingSolid(theRoof, curSection, 0);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Like FindIntersetionSolidEx, but it also collects the start points of non-dormer
		/// sections into a footprint polygon and records each surface's holes on its crease
		/// connection. It subtracts the crease box from later creases that have overhang, and trims
		/// the result to the footprint unless the roof is flagged as a cutter.
		/// </summary>
		private Solid FindIntersetionSolidEx1(GarmeZoStyle theRoof)
		{
			try
			{
				Poly3 polySection = new Poly3();
				Solid solid = new Solid();
				for (int i = 0; i < theRoof.GetSectionCount(); i++)
				{
					GarmeZoSection section = theRoof.GetSection(i);
					if (!section.IsDormer)
					{
						polySection.Points.Add(new Vector3(section.BaseLine.p1));
					}
					if (!((GarmeZoCreaseBase)section.GetCrease(0)).IsVerge)//don't consider it
					{
						Solid solid2 = new Solid();
						for (int j = 0; j < section.GetCreaseCount(); j++)
						{
							Solid solid3 = new Solid();
							GarmeZoCreaseBase crease = (GarmeZoCreaseBase)section.GetCrease(j);
							Poly3List polyList = GetRoofPolygons0(crease);
							if (polyList.Count > 0)
							{
								_RoofCreaseConnection roofCreaseConnection = new _RoofCreaseConnection(section, crease, null);
								roofCreaseConnection.holes = new Poly3List();
								tempCreaseConnectionList.Add(roofCreaseConnection);
								int number = tempCreaseConnectionList.Count;
								foreach (GarmeZoSurface surface in polyList)
								{
									if (null != surface.Holes)
									{
										if (surface.Holes.Count > 0)
										{
											foreach (GarmeZoSurface surf in surface.Holes)
											{
												int result = roofCreaseConnection.holes.Add(surf);
											}
										}
									}
									Solid surface2 = AECRoofElement.CreateRoofsurfaceInvertSolid(false, theRoof, surface, number, 0);
									if (null != surface2)
									{
										solid3 = Solid.Union(solid3, surface2);
									}
								}

								if ((j > 0) && ((GarmeZoCreaseBase)crease).Overhang > 0.0001)
								{
									Solid src = GetComputingSolid(theRoof, section, j);
									if (null != src)
									{
										solid3.Difference(src);
									}
								}
								solid2 = Solid.Union(solid2, solid3);
							}
						}
						solid.Union(solid2);
					}
				}
				bool addSolid = true;
				BaseRoofShape br = theRoof.BaseObjectReference as BaseRoofShape;
				if (null != br)
				{
					if (FlagSet.AnyFlagsSet(br.ShapeProps.IsMergeGroupElement, RoofShapeProperties.IsMGEFlags.Cutter))
					{
						addSolid = false;
					}
				}

				if (addSolid)
				{
					//generate boundary
					BBox3 box = polySection.GetBBox();
					Solid solid5 = new Solid();
					Vector3 ext = new Vector3(40 + box.Width, 40 + box.Depth, 40);
					solid5.Box(ext);
					solid5.Translate(new Vector3(-box.min.x - 20, -box.min.y - 20, theRoof.Min.z - 1));

					Vector3 extrVector = new Vector3(0, 0, 42);
					Solid solid4 = new Solid();
					solid4.Sweep(polySection, extrVector, -1, -1, -1);
					solid4.Translate(new Vector3(0, 0, theRoof.Min.z - 2));
					solid5.Difference(solid4);
					solid5.Translate(new Vector3(0, 0, -21));
					solid.Difference(solid5);
				}
				return solid;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Same result as FindIntersetionSolidEx1, but solids are gathered in lists and united once
		/// per crease, per section and per roof through SolidUnion. Empty crease solids are skipped
		/// before the crease box is subtracted. CalculateLayer uses this variant.
		/// </summary>
		private Solid FindIntersetionSolidEx2(GarmeZoStyle theRoof)
		{
			try
			{
				Poly3 polySection = new Poly3();
				SolidCollList collBuffer = new SolidCollList();
				for (int i = 0; i < theRoof.GetSectionCount(); i++)
				{
					GarmeZoSection section = theRoof.GetSection(i);
					if (!section.IsDormer)
					{
						polySection.Points.Add(new Vector3(section.BaseLine.p1));
					}
					if (!((GarmeZoCreaseBase)section.GetCrease(0)).IsVerge)//don't consider it
					{
						SolidCollList collection = new SolidCollList();
						for (int j = 0; j < section.GetCreaseCount(); j++)
						{
							SolidCollList collection2 = new SolidCollList();
							GarmeZoCreaseBase crease = (GarmeZoCreaseBase)section.GetCrease(j);
							Poly3List polyList = GetRoofPolygons0(crease);
							if (polyList.Count > 0)
							{
								_RoofCreaseConnection roofCreaseConnection = new _RoofCreaseConnection(section, crease, null);
								roofCreaseConnection.holes = new Poly3List();
								tempCreaseConnectionList.Add(roofCreaseConnection);
								int number = tempCreaseConnectionList.Count;
								foreach (GarmeZoSurface surface in polyList)
								{
									if (null != surface.Holes)
									{
										if (surface.Holes.Count > 0)
										{
											foreach (GarmeZoSurface surf in surface.Holes)
											{
												int result = roofCreaseConnection.holes.Add(surf);
											}
										}
									}
									Solid surface2 = AECRoofElement.CreateRoofsurfaceInvertSolid(false, theRoof, surface, number, 0);
									if (null != surface2)
									{
										collection2.Add(surface2);
									}
								}



								Solid solidR = AECRoofElement.SolidUnion(collection2);
								if (null != solidR)
								{
									if (!solidR.IsEmpty)
									{
										if ((j > 0) && ((GarmeZoCreaseBase)crease).Overhang > 0.0001)
										{
											Solid src = GetComputingSolid(theRoof, section, j);
											if (null != src)
											{
												solidR.Difference(src);
											}
										}
										collection.Add(solidR);
									}
								}
							}
						}
						if (collection.Count > 0)
						{
							int result = collBuffer.Add(AECRoofElement.SolidUnion(collection));
						}
					}
				}
				Solid solid = AECRoofElement.SolidUnion(collBuffer);
				bool addSolid = true;
				BaseRoofShape br = theRoof.BaseObjectReference as BaseRoofShape;
				if (null != br)
				{
					if (FlagSet.AnyFlagsSet(br.ShapeProps.IsMergeGroupElement, RoofShapeProperties.IsMGEFlags.Cutter))
					{
						addSolid = false;
					}
				}

				if (addSolid)
				{
					//generate boundary
					BBox3 box = polySection.GetBBox();
					Solid solid5 = new Solid();
					Vector3 ext = new Vector3(40 + box.Width, 40 + box.Depth, 40);
					solid5.Box(ext);
					solid5.Translate(new Vector3(-box.min.x - 20, -box.min.y - 20, theRoof.Min.z - 1));

					Vector3 extrVector = new Vector3(0, 0, 42);
					Solid solid4 = new Solid();
					solid4.Sweep(polySection, extrVector, -1, -1, -1);
					solid4.Translate(new Vector3(0, 0, theRoof.Min.z - 2));
					solid5.Difference(solid4);
					solid5.Translate(new Vector3(0, 0, -21));
					solid.Difference(solid5);
				}
				return solid;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Recreates the cutting solid of crease connection number with material number + 1,
		/// matching the 1-based number given by the solid builders. It subtracts the merged solid
		/// of all roofs, and the faces left with that material are the surface pieces still
		/// exposed. Those pieces replace the crease's surfaces; when no piece remains, the crease
		/// loses all surfaces.
		/// </summary>
		private void Adjust(int number, Solid theRoofSolid)
		{
			try
			{
				_RoofCreaseConnection roofCreaseConnection = tempCreaseConnectionList[number];
				GarmeZoCreaseBase crease = roofCreaseConnection.edge;
				Poly3ExList holes = new Poly3ExList();
				foreach (GarmeZoSurface surface in crease.Surfaces)
				{
					GarmeZoStyle parentRoof = crease.ParentSection.ParentRoof;
					Solid solid = AECRoofElement.CreateRoofsurfaceInvertSolid
					(
						true,
						parentRoof,
						surface,
						number + 1,
						-1
					);
					if (null != solid)
					{
						solid.Difference(theRoofSolid.Clone() as Solid);
						Poly3ExList polyList = solid.GetFacesPolysMaterialSpecific(number + 1, true);
						polyList = Poly3Ex.Union(polyList);
						if (null != polyList)
						{
							if (polyList.Count > 0)
							{
								Poly3ExList deleList = new Poly3ExList();
								foreach (Poly3Ex poly in polyList)
								{
									foreach (Poly3 cpoly in poly.Contours)
									{
										// Drops redundant points; a piece whose outer contour
										// keeps fewer than three points, or that has no contour,
										// is removed below.
										PolyTools.RemoveUnnecessaryPoints(cpoly, 0.0005, 1e-5); ;
									}
									if (poly.Contours.Count > 0)
									{
										if (poly.Contours[0].Points.Count < 3)
										{
											int result = deleList.Add(poly);
											continue;
										}
									}
									if (poly.Contours.Count == 0)
									{
										int result = deleList.Add(poly);
									}
								}
								if (deleList.Count > 0)
								{
									foreach (Poly3Ex poly in deleList)
									{
										polyList.Remove(poly);
									}
								}


								if (polyList.Count > 0)
								{
									holes.AddRange(polyList);
								}
							}
						}
					}
				}
				if (holes.Count > 0)
				{
					// Existing surfaces are reused for the first count pieces, extra pieces become
					// new surfaces, and surplus surfaces are removed from the end. For example,
					// two surfaces and three pieces add one surface, while two surfaces and one
					// piece remove the second surface.
					int count = Util.Min(holes.Count, crease.Surfaces.Count);
					for (int i = 0; i < holes.Count; i++)
					{
						Poly3Ex poly = holes[i] as Poly3Ex;
						Plane plane = poly.GetPolygonPlane();
						if (plane != null)
						{
							// Pieces facing downward are reversed, so every resulting surface
							// faces upward.
							if (plane.Normal.z < -1e-05)
							{
								poly.Revert();
							}
						}
					}
					for (int i = 0; i < count; i++)
					{
						Poly3Ex poly = holes[i] as Poly3Ex;
						if (poly.ContourCount > 0)
						{
							GarmeZoSurface surface = crease.GetSurface(i);
							surface.SetCoordinates(poly[0]);
							NewMethod(surface, poly, true);
						}
					}
					for (int i = count; i < holes.Count; i++)
					{
						Poly3Ex poly = holes[i] as Poly3Ex;
						if (poly.ContourCount > 0)
						{
							GarmeZoSurface surface = new GarmeZoSurface();
							surface.SetCoordinates(poly[0]);
							NewMethod(surface, poly, true);
							crease.AddSurface(surface);
						}
					}

					int pos = crease.Surfaces.Count;
					while (pos > holes.Count)
					{
						bool l = crease.RemoveSurface(crease.GetSurface(pos - 1));
						pos--;
					}

					// Each recorded original hole is added back to every resulting surface that it
					// lies inside, which the test detects when subtracting the surface from the
					// hole leaves nothing.
					if (roofCreaseConnection.holes != null)
					{
						if (roofCreaseConnection.holes.Count > 0)
						{
							foreach (GarmeZoSurface surface in crease.Surfaces)
							{
								foreach (GarmeZoSurface holesur in roofCreaseConnection.holes)
								{
									Poly3List buffer = new Poly3List();
									int value = buffer.Add(surface);
									Poly3List p3l = GarmeZo.C1Poly3W.Difference(holesur, buffer);
									if (null == p3l || p3l.Count < 1)
									{
										surface.AddHole(holesur);
									}
								}
							}
						}
					}

				}
				else
				{
					crease.Surfaces.Clear();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Same steps as CalculateLayer, except every layer gets exactly the shared lowest z, and
		/// the roof solids are united one at a time.
		/// </summary>
		private void RecalculateLayerEx(List<GarmeZoStyle> layers)
		{
			tempCreaseConnectionList = new List<_RoofCreaseConnection>();
			double zSeed = 1e+99;
			foreach (GarmeZoStyle theRoof in layers)
			{
				zSeed = Util.Min(zSeed, theRoof.Min.z);
			}
			foreach (GarmeZoStyle theRoof in layers)
			{
				theRoof.Min.z = zSeed;
			}

			Solid theRoofSolid = new Solid();
			foreach (GarmeZoStyle theRoof in layers)
			{
				Solid solid = FindIntersetionSolidEx2(theRoof);
				if (null != solid)
				{
					theRoofSolid.Union(solid);
				}
				if (null != progressDialog)
				{
					progressDialog.OverallValue++;
				}
			}
			for (int i = 0; i < tempCreaseConnectionList.Count; i++)
			{
				Adjust(i, theRoofSolid);
			}

			CalcRoofEdgeInfo _fcREI = new CalcRoofEdgeInfo(layers);
			bool _bCREIcalc = _fcREI.Calc();
			if(RecalcRoofInLayersEx())
			{
				_bCREIcalc = _fcREI.Calc();
			}

			if (null != progressDialog)
			{
				progressDialog.OverallValue++;
			}
		}
		/// <summary>
		/// Merges one list of layers. It resets the crease list, then lowers every layer's Min.z to
		/// the shared lowest value minus 0.1 per position in the list, builds and unions the
		/// cutting solid of each layer, and trims each recorded crease. For example, mins 120, 100
		/// and 150 become 100, 99.9 and 99.8. Min.z positions the boxes in FindIntersetionSolidEx2.
		/// </summary>
		private void CalculateLayer(List<GarmeZoStyle> layers)
		{
			tempCreaseConnectionList = new List<_RoofCreaseConnection>();
			double zSeed = 1e+99;
			foreach (GarmeZoStyle theRoof in layers)
			{
				zSeed = Util.Min(zSeed, theRoof.Min.z);
			}
			double incrasement = 0;
			foreach (GarmeZoStyle theRoof in layers)
			{
				theRoof.Min.z = zSeed - incrasement;
				incrasement += 0.1;
			}
			SolidCollList collBuffer = new SolidCollList();
			foreach (GarmeZoStyle theRoof in layers)
			{
				Solid solid = FindIntersetionSolidEx2(theRoof);
				if (null != solid)
				{
					int result = collBuffer.Add(solid);
				}

				if (null != progressDialog)
				{
					progressDialog.OverallValue++;
				}

			}

			Solid theRoofSolid = AECRoofElement.SolidUnion(collBuffer);
			for (int i = 0; i < tempCreaseConnectionList.Count; i++)
			{
				Adjust(i, theRoofSolid);
			}

			//Process Reflex Internal corners for the remaining surface edges in the merged layers
			CalcRoofEdgeInfo _fcREI = new CalcRoofEdgeInfo(layers);
			bool _bCREIcalc = _fcREI.Calc();
			if(RecalcRoofInLayersEx())
			{
				//Calc again so that the CornerType and ConnectedRidgeType properties are synchronised with the rest of the calculations
				_bCREIcalc = _fcREI.Calc();
			}

			if (null != progressDialog)
			{
				progressDialog.OverallValue++;
			}
		}
		// corrects the geometry where surface edges connected to a reflex corner are at different heights
		private bool RecalcRoofInLayersEx()
		{
			// Collects surface edges whose edge info has type 8 or 9 and whose two ends differ in
			// height by more than 1e-5. For each unvisited edge it compares with the neighbour
			// edge and queues cuts. It then re-cuts the queued surfaces and returns whether any
			// cut was queued.
			try
			{
				tempChangedSurfaceList = new List<_RoofCreaseConnection>();
				List<_RoofSurfaceWithHole> _edgeList = new List<_RoofSurfaceWithHole>();

				foreach (_RoofCreaseConnection _creaseConnection in tempCreaseConnectionList)
				{
					GarmeZoCreaseBase _crease = _creaseConnection.edge;
					GarmeZoEdgeInfo _edgeInfo = null;

					foreach (GarmeZoSurface _surface in _crease.Surfaces)
					{
					foreach (GarmeZoEdge _surfaceEdge in _surface.Points)
					{
						_edgeInfo = _surfaceEdge.Info;
						if (_edgeInfo != null)
						{
							switch (_edgeInfo.TypeID)
							{
								case 8:
								case 9:
									if (Brivelin.CyMath.Util.Abs(((Brivelin.CyMath.Vector3)_surfaceEdge).z - _surfaceEdge.P2.z) > 1e-05)
									{
										_edgeList.Add(new _RoofSurfaceWithHole(_surfaceEdge));
									}
									break;

								default:
									break;
							}
						}
					}
				}
				}


				foreach (_RoofSurfaceWithHole _edgeWithHole in _edgeList)
				{
					if (_edgeWithHole._Visited == false)
					{
						GarmeZoEdge _edge = null;
						GarmeZoEdge oldEdge = null;

						if (RecalculateRoofInLayer(_edgeWithHole, out _edge, out oldEdge))
						{
							_edgeWithHole._Visited = true;
							// After a successful comparison, the neighbour edge is marked too, so
							// the same pair is not compared again from the other side.
							GarmeZoEdge _other = _edgeWithHole._OldEdge.Info.NeighbourEdge;
							if (_other != null)
							{
								foreach (_RoofSurfaceWithHole _newEdgeWithHole in _edgeList)
								{
									if (((Object)_newEdgeWithHole._OldEdge).Equals(_other))
									{
										_newEdgeWithHole._Visited = true;
									}
								}
							}
						}
					}
				}

				foreach (_RoofCreaseConnection change in tempChangedSurfaceList)
				{
					// Each surface is re-cut in its own try, so one failing surface is logged
					// without stopping the rest.
					try
					{
						if (change.solids != null)
						{
							if (change.solids.Count > 0)
							{
								GarmeZoStyle parentRoof = change.surface.Crease.ParentSection.ParentRoof;
								Solid t1 = AECRoofElement.CreateRoofsurfaceInvertSolid(true, parentRoof, change.surface, 1, -1);
								foreach (Solid s in change.solids)
								{
									t1.Difference(s);
								}
								Poly3ExList polyList = t1.GetFacesPolysMaterialSpecific(1, true);
								if (null != polyList)
								{
									// The new outline is applied only when exactly one face of
									// material 1 remains after subtraction. Existing holes are
									// kept, because NewMethod is called with first false.
									if (polyList.Count == 1)
									{
										Poly3Ex poly = polyList[0];
										if (poly.ContourCount > 0)
										{
											foreach (Poly3 contour in poly.Contours)
											{
												PolyTools.RemoveUnnecessaryPoints(contour, 1e-05, 1e-05);
											}
											poly.Revert();
											change.surface.SetCoordinates(poly[0]);
											NewMethod(change.surface, poly, false);
										}
									}
								}

							}
						}
					}
					catch (Exception ex)
					{
						Logging.Log(this, ex.StackTrace, LoggingType.Error);
					}
				}
				return tempChangedSurfaceList.Count > 0;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Keeps one change entry per surface, found by reference equality, and appends the solid
		/// of newEdgeSurface (material 2) to the solids that RecalcRoofInLayersEx later subtracts
		/// from oldEdgeSurface.
		/// </summary>
		private void AddChangeSolid
		(
			GarmeZoSurface oldEdgeSurface,
			GarmeZoSurface newEdgeSurface
		)
		{
			try
			{
				GarmeZoStyle parentRoof = newEdgeSurface.Crease.ParentSection.ParentRoof;
				_RoofCreaseConnection selectSurfaceChange = null;
				foreach (_RoofCreaseConnection rsc in tempChangedSurfaceList)
				{
					if (((Object)rsc.surface).Equals(oldEdgeSurface))
					{
						selectSurfaceChange = rsc;
						break;
					}
				}
				if (selectSurfaceChange == null)
				{
					selectSurfaceChange = new _RoofCreaseConnection(null, null, oldEdgeSurface);
					selectSurfaceChange.solids = new SolidCollList();
					tempChangedSurfaceList.Add(selectSurfaceChange);
				}
				Solid solid = AECRoofElement.CreateRoofsurfaceInvertSolid(false, parentRoof, newEdgeSurface, 2, -1);
				selectSurfaceChange.solids.Add(solid);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Finds one comparison edge on each side of the uneven edge pair and returns false when
		/// either side has none. If both edges sit at nearly the same height (within 0.002), each
		/// surface is cut by the other. Otherwise the higher edge's surface is cut by the other
		/// surface only when it still lies below the top of the other side's intermediate edge.
		/// </summary>
		private bool RecalculateRoofInLayer
			(_RoofSurfaceWithHole _edge, out GarmeZoEdge _edge1, out GarmeZoEdge _edge2)
		{
			_edge1 = null;
			_edge2 = null;
			try
			{
				GarmeZoEdge _oldEdge1;
				_edge1 = RecalculateRoofInLayer(_edge._OldEdge, out _oldEdge1);
				GarmeZoEdge _oldEdge2;
				_edge2 = RecalculateRoofInLayer(_edge._OldEdge.Info.NeighbourEdge, out _oldEdge2);

				if (_edge1 == null || _edge2 == null)
				{
					return false;
				}

				GarmeZoSurface _surf1 = _edge1.Info.ParentSurface;
				GarmeZoSurface _surf2 = _edge2.Info.ParentSurface;

				if (Util.NearEqual(_edge1.z, _edge2.z, 0.002))
				{
					AddChangeSolid(_surf1, _surf2);
					AddChangeSolid(_surf2, _surf1);
				}
				else
				{
					// For example, _edge1.z 3.0, _edge2.z 2.5 and an intermediate edge running
					// from 2.8 to 3.2 give 3.0 < 3.2, so the first surface is cut and the method
					// returns at once.
					if (_edge1.z > _edge2.z)
					{
						if (_oldEdge2 != null)
						{
							double _newZ = Util.Max(_oldEdge2.z, _oldEdge2.P2.z);
							if (_edge1.z < _newZ)
							{
								AddChangeSolid(_surf1, _surf2);
								return true;
							}
						}
					}
					if (_edge2.z > _edge1.z)
					{
						if (_oldEdge1 != null)
						{
							double _newZ = Util.Max(_oldEdge1.z, _oldEdge1.P2.z);
							if (_edge2.z < _newZ)
							{
								AddChangeSolid(_surf2, _surf1);
							}
						}
					}
				}

				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Searches the edge's own surface in two FindEdge steps with tolerance 0.0001. The first
		/// search starts at the far end when the edge descends toward P2, or at the edge start
		/// otherwise. The second search starts from the edge found first when there is one, and
		/// from the given edge when there is not. The first result is passed out as otherEdge, and
		/// null is returned for a null edge or on error.
		/// </summary>
		private GarmeZoEdge RecalculateRoofInLayer
			(GarmeZoEdge _edge, out GarmeZoEdge otherEdge)
		{
			otherEdge = null;
			try
			{
				if (_edge == null)
				{
					return null;
				}

				GarmeZoEdge retEdge = null;

				GarmeZoEdgeInfo _info = _edge.Info;
				Vector3 _farPoint = _edge.P2;
				GarmeZoSurface _srf = _edge.Info.ParentSurface;

				if (_farPoint.z < _edge.z)
				{
					otherEdge = _srf.FindEdge
						(_edge, 4, _farPoint, 0.0001);
					if (otherEdge != null)
					{
						retEdge = _srf.FindEdge
						(otherEdge, 1, otherEdge.P2, 0.0001);
					}
					else
					{
						retEdge = _srf.FindEdge
						(_edge, 1, _edge, 0.0001);
					}
				}
				else
				{
					otherEdge = _srf.FindEdge
						(_edge, 4, _edge, 0.0001);
					if (otherEdge != null)
					{
						retEdge = _srf.FindEdge
						(otherEdge, 1, otherEdge, 0.0001);
					}
					else
					{
						retEdge = _srf.FindEdge
						(_edge, 1, _edge, 0.0001);
					}
				}

				return retEdge;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}
	}

}
