/*
 * Holds the input and output of a trim cut: the original objects, one reference point per object,
 * the cutting planes and a few flags. CutBars and CutElements clone each object, place the cut on
 * the clone and collect the clones in objectsBuffer, leaving the originals unchanged. The dialog
 * copies values with CopyValuesTo and CopyValuesFrom, which share planes and reference points but
 * clone the buffer.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyAEC;
using Brivelin.CyGUI;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.Serialization;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;
using Brivelin.CyCore.Collections;

namespace DortaRo.Elements.Edit
{
	/// <summary>
	/// CADProperties of a TrimCut Element
	/// </summary>
	public class TrimCutProperties : AECProperties, ICyDialogPageProvider
	{
		#region private fields


		/// <summary>
		/// The original objects to cut; index i matches refPoints[i].
		/// </summary>
		BaseObjectCollList objects;
		/// <summary>
		/// here are the objects after cut stored.
		/// </summary>
		BaseObjectCollList objectsBuffer;

		/// <summary>
		/// Planes to take as cutting elements
		/// </summary>
		List<PlanePN> planes;
		
		/// <summary>
		/// Points where cutting elements are set into the cutting element (as beams or as soons before cutting)
		/// </summary>
		Vector3List refPoints;

		double distance;

		bool freecutting;

		/// <summary>
		/// take the other side as trimming
		/// </summary>
		bool changeCuttingSide;
		
		bool showChangeSideButton;

		#endregion

		# region constructors/destructor

		/// <summary>
		/// Objects, planes and reference points stay null here, so they must be set through the
		/// properties before either cut method runs.
		/// </summary>
		public TrimCutProperties():base(typeof(TrimCutProperties),0)
		{
		}

		public TrimCutProperties(Type baseObjTyp):base(baseObjTyp,0)
		{
		}

		public TrimCutProperties(BaseObjectCollList baseObjects, Vector3List refPoints, List<PlanePN> planes,bool isFreeCutting,bool showChangeSideButton)
			: base(typeof(TrimCutProperties),0)
		{
			// The lists are stored as given, so the caller's lists and these properties refer to
			// the same objects.
			objects = baseObjects;
			this.refPoints = refPoints;
			this.planes = planes;
			freecutting = isFreeCutting;
     		this.showChangeSideButton=showChangeSideButton;
		}
		
		public TrimCutProperties(TrimCutProperties source)
			: base(source)
		{
			// The object lists are cloned; planes and reference points stay shared with the
			// source.
			if (source.objects != null)
				objects = source.objects.Clone() as BaseObjectCollList;
			if (source.objectsBuffer != null)
				objectsBuffer = source.objectsBuffer.Clone() as BaseObjectCollList;
			if (source.planes != null)
				planes = source.planes;
			if (source.refPoints != null)
				this.refPoints = source.refPoints;
			this.freecutting = source.freecutting;
			this.distance = source.distance;
			this.changeCuttingSide = source.changeCuttingSide;
			// showChangeSideButton is copied here, but CopyTrimCutPropertiesValues copies neither
			// it nor objects.
			showChangeSideButton=source.showChangeSideButton;
		}
		
		#endregion

		#region copy values

		private static void CopyTrimCutPropertiesValues(TrimCutProperties destination, TrimCutProperties source)
		{
			// The buffer is cloned without a null check, so the source must already hold a cut
			// result.
			destination.objectsBuffer = source.objectsBuffer.Clone() as BaseObjectCollList;
			destination.planes = source.planes;
			destination.refPoints = source.refPoints;
			destination.distance = source.distance;
			
			destination.freecutting = source.freecutting;
			destination.changeCuttingSide = source.changeCuttingSide;
			
		}

		#endregion

		#region methods

		#region aec properties

		public override string DialogTitle { get { return Constants._EditBeams_Title_EditTrimCutProps; } }

		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws, copying onto itself does nothing, and a destination of
			// another type throws before anything is copied.
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			if (destination == this)
				return;

			TrimCutProperties typedDestination = destination as TrimCutProperties;
			if (typedDestination == null)
				throw new BaseArgumentException("destination", "destination");

			base.CopyValuesTo(destination);
			CopyTrimCutPropertiesValues(typedDestination, this);
		}

		public override void CopyValuesFrom(CyDialogData source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");
			if (source == this)
				return;

			TrimCutProperties typedSource = source as TrimCutProperties;
			if (typedSource == null)
				throw new BaseArgumentException("source", "source");

			base.CopyValuesFrom(source);
			CopyTrimCutPropertiesValues(this, typedSource);
		}
		/// <summary>
		/// The adding and added events are fired back to back with the same arguments, and the
		/// method returns true in every case.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventargs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventargs);
			FireAddedDialogPages(eventargs);
			return true;
		}
		#endregion

		#region trim cut

		/// <summary>
		/// With one plane, that plane is the cut plane and the root plane is null; with two, the
		/// second is the root plane, and any further planes are ignored. The passed distance is
		/// used rather than the Distance field, and trim is passed inverted.
		/// </summary>
		public void CutBars(double distance, bool trim)
		{
			objectsBuffer = new BaseObjectCollList() ;
			for (int i = 0; i < objects.Count; i++)
			{
				// Every object must clone to a BarNcBaseElement, because a null clone fails on
				// Bough.
				var retVal = objects[i].CloneUndo() as BarNcBaseElement;
				PlanePN pln = null;
				PlanePN plnRoot = null;
				if (planes.Count > 0) pln = Planes[0];
				if (planes.Count > 1) plnRoot = Planes[1];
				// refPoints must hold at least as many points as there are objects.
				CncSaws.CNC_PlaceSaw(retVal.Bough, refPoints[i], pln,plnRoot, distance, !trim);
				int iX=objectsBuffer.Add(retVal);
			}
		}

		public void CutElements(double distance)
		{
			objectsBuffer = new BaseObjectCollList();

			for (int i = 0; i < objects.Count; i++)
			{
				// Objects that are not INcElement are skipped and not buffered, so the buffer can
				// be shorter than objects while refPoints[i] still follows the original index.
				BaseObject retVal = objects[i].CloneUndo() as BaseObject;
				INcElement inc = retVal as INcElement;
				if (inc != null)
				{
					PlanePN pln = null;
					PlanePN plnRoot = null;
					if (planes.Count > 0) pln = Planes[0];
					if (planes.Count > 1) plnRoot = Planes[1];
					NcNode node = CncSaws.CNC_PlaceFreeCutOnPlanes(inc.Bough, refPoints[i], pln,plnRoot, this.changeCuttingSide, distance);
					int iX = objectsBuffer.Add(retVal);
				}
			}
		}
		#endregion

		#region properties

		public BaseObjectCollList Objects { get { return objects; } set { objects = value; } }
		public BaseObjectCollList ObjectsBuffer { get { return objectsBuffer; } set { objectsBuffer = value; } }
		public List<PlanePN> Planes { get { return planes; } set { planes = value; } }
		public Vector3List RefPoints { get { return refPoints; } set { refPoints = value; } }
		public double Distance { get { return distance; } set { distance = value; } }
		public bool FreeCut { get { return freecutting; } set { freecutting= value; } }
		public bool ChangeCutingSide { get { return changeCuttingSide; } set { changeCuttingSide = value; } }
		public bool ShowChangeCutingSideButton { get { return showChangeSideButton; } set { showChangeSideButton = value; } }
		#region cloning

		public override object Clone()
		{
			return new TrimCutProperties(this);
		}

		#endregion

		#endregion

		#endregion
	}
}
