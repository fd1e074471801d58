/*
 * Holds the settings of a dormer on a roof, such as type, widths, prick values, eaves break, side
 * overhang and local position, and pairs them with a shaping object that InitShaping chooses from
 * the dormer type. Values move between instances through CopyValuesFrom and CopyValuesTo, into and
 * out of a configuration category through ReadDefaults and WriteDefaults, and through
 * ISerializable. The preview code builds a BaseDormer from these properties and draws it. Picking
 * a solid in the preview selects the dialog page of the matching section. The shaping object must
 * be rebuilt whenever mTyp changes: every constructor ends with InitShaping, but the Typ setter
 * only stores the value.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.Preview;
using System.Runtime.Serialization;

namespace Brivelin.CyAEC.Elements.Roof 
{
	/// <summary>
	/// Common variables for dormers
	/// </summary>
	[Serializable]
	public class DormerBaseProperties : RoofStyleBaseProperties, ICyDialogPageProvider, ICyDialogPreviewProvider, ICyDialogDefaultsProvider 
	{
		/// <summary>
		/// These defaults match the fallbacks ReadDefaults uses when the WIDTH or WIDTHTOP option
		/// is missing.
		/// </summary>
		private double mWidth = 3.0,mWidthTop = 3.0;
		/// <summary>
		/// Created by InitShaping from mTyp and never serialized. A shaping built for an old type
		/// stays in place until InitShaping runs again.
		/// </summary>
		private DormerShaping mShaping;
		private eDormerTypes mTyp;
		private bool mWithWidthTop;
		/// <summary>
		/// Defaults 1.0 and 0.001, the same values ReadDefaults falls back to for PRICK and
		/// PRICKMAXRUNG.
		/// </summary>
		private double mPrick=1.0;
		private double mMaxRungPrick=0.001;
		private bool mCappedWing = false;

		/// <summary>
		/// These two fields belong to data version 1. The deserialization constructor falls back to
		/// false and 0.2 when they cannot be read.
		/// </summary>
		private bool mEavesBreak = false;
		private double mSideOverhang = 0.2;

		/// <summary>
		/// Offset added by the translation in SetReferenceEdges before the edges are rotated and
		/// moved onto the reference line.
		/// </summary>
		private Vector2 mLocalPosition;
		/// <summary>
		/// Shared by reference when values are copied, and neither written nor read by
		/// serialization, so it is null after deserialization.
		/// </summary>
		private RoofSection mParentSection;

		public DormerBaseProperties(eDormerTypes typ) : this(typ, typeof(BaseDormer))
		{
		}

		//#################################################################################################
		//Constructors
		//#################################################################################################
		public DormerBaseProperties(eDormerTypes typ, Type baseObjectType) : base(baseObjectType, (int)typ)
		{
			// Version 1 is the layout that includes EavesBreak and SideOverhang.
			DataVersion = 1;
			preferedPageDialog=PageDialogType.RuntimeOnly;

			mTyp = typ;
			// Starts at a new Vector2 with no parent section; callers set ParentSection and
			// LocalPosition later.
			mLocalPosition = new Vector2();

			InitShaping();
		}

		public DormerBaseProperties(eDormerTypes typ, RoofSection parentSection, Vector2 localPosition) : base(typeof(BaseDormer), (int)typ)
		{
			DataVersion = 1;
			preferedPageDialog=PageDialogType.RuntimeOnly;

			mTyp = typ;
			// Builds a new Vector2 from the argument instead of keeping the caller's instance.
			mLocalPosition = new Vector2(localPosition);
			mParentSection = parentSection;

			InitShaping();

		}

		/// <summary>
		/// The base copies the style properties, and CopyValuesFrom then copies the dormer fields.
		/// CopyValuesFrom rebuilds the shaping only when the type differs from this object's
		/// initial mTyp, so the call on the next lines makes sure the copy always owns a shaping
		/// bound to itself.
		/// </summary>
		public DormerBaseProperties( DormerBaseProperties source) : base((RoofStyleBaseProperties)source)
		{
			if(source == null)
				throw new BaseArgumentNullException("source", "parent");

			CopyValuesFrom(source);
			InitShaping();
		}

		/// <summary>
		/// Type, position and parent are overridden after copying. InitShaping runs last so that
		/// the shaping matches the new type rather than the source's.
		/// </summary>
		public DormerBaseProperties(DormerBaseProperties source, eDormerTypes typ, RoofSection parentSection, Vector2 localPosition) : 
			base((RoofStyleBaseProperties)source )
		{
			if(source == null)
				throw new BaseArgumentNullException("source", "parent");

			CopyValuesFrom(source);
			mTyp = typ;
			mLocalPosition = new Vector2(localPosition);
			mParentSection = parentSection;

			InitShaping();
		}
		#region Serialization
		protected DormerBaseProperties ( SerializationInfo info, StreamingContext context ) : base (info, context)
		{
			// The core fields have no fallback. A missing entry makes GetValue throw and
			// deserialization fail.
			mLocalPosition = (Vector2)info.GetValue("LocalPosition", typeof(Vector2));
			mTyp = (eDormerTypes)info.GetValue("Typ", typeof(eDormerTypes));
			mWidth = (double)info.GetValue("Width", typeof(double));
			mWithWidthTop = (bool)info.GetValue("WithWidthTop", typeof(bool));
			mWidthTop = (double)info.GetValue("WidthTop", typeof(double));
			mPrick = (double)info.GetValue("Prick", typeof(double));
			mMaxRungPrick = (double)info.GetValue("MaxRungPrick", typeof(double));
			mCappedWing = (bool)info.GetValue("CappedWing", typeof(bool));

			// With DataVersion above 0 each newer field is read separately. GetValue throws when a
			// name is absent, and the catch then restores that field's default.
			if(DataVersion > 0)
			{
				try
				{
					mEavesBreak = (bool)info.GetValue("EavesBreak", typeof(bool));
				}
				catch
				{
					mEavesBreak = false;
				}

				try
				{
					mSideOverhang = (double)info.GetValue("SideOverhang", typeof(double));
				}
				catch
				{
					mSideOverhang = 0.2;
				}
			}
			else
			{
				mEavesBreak = false;
				mSideOverhang = 0.2;
			}

			// The shaping is not stored, so it is recreated from the restored mTyp.
			InitShaping();
		}
		#endregion Serialization

		//#################################################################################################
		//Local
		//#################################################################################################
		protected virtual void SetOpposides()
		{
			// Pairing happens only with exactly three sections, and only when the left section
			// already has an opposite. In that case left and right become each other's opposite.
			if (RoofSections.Count == 3 )
			{
				if (SecLeft.OppositeSection != null )
				{
					SecLeft.OppositeSection = SecRight;
					SecRight.OppositeSection = SecLeft;
				}
			}
		}

		/// <summary>
		/// Copies every dormer field except mShaping. The position gets a new vector, while the
		/// parent section is shared. Callers must rebuild the shaping when the type changed. The
		/// destination's opposite links are then re-paired.
		/// </summary>
		private static void CopyDormerValues(DormerBaseProperties destination, DormerBaseProperties source)
		{
			destination.mTyp = source.mTyp;
			destination.mWidth = source.mWidth;
			destination.mWithWidthTop = source.mWithWidthTop;
			destination.mWidthTop = source.mWidthTop;
			destination.mLocalPosition = new Vector2(source.mLocalPosition);
			destination.mPrick = source.mPrick;
			destination.mMaxRungPrick = source.mMaxRungPrick;
			destination.mParentSection = source.mParentSection;
			destination.mCappedWing = source.mCappedWing;
			destination.mEavesBreak = source.mEavesBreak;
			destination.mSideOverhang = source.mSideOverhang;
			destination.SetOpposides();

		}

		//#################################################################################################
		//ICyDialogPageProvider
		//#################################################################################################

		public override void CopyValuesTo (CyDialogData destination)
		{
			// Copying onto itself returns at once, and a destination that is not a dormer is
			// rejected with an exception.
			if(destination == null)
				throw new BaseArgumentNullException("destination");

			if(destination == this)
				return;

			DormerBaseProperties dst;

			if(!(destination is DormerBaseProperties))
				throw new BaseArgumentException("destination is not DormerBaseProperties. The destination must be a dormer roof!");


			dst = destination as DormerBaseProperties;
			// The destination's old type is kept so that its shaping is rebuilt only when the copy
			// changes the type.
			eDormerTypes oldTyp = dst.mTyp;

			// Base style values are copied first, then the dormer fields.
			base.CopyValuesTo (destination);
			CopyDormerValues(dst, this);
			if(dst.mTyp != oldTyp)
				dst.InitShaping();
		}

		public override void CopyValuesFrom (CyDialogData source)
		{
			if(source == null)
				throw new BaseArgumentNullException("source");

			if(source == this)
				return;

			DormerBaseProperties src = source as DormerBaseProperties;
			if(src == null)
				throw new BaseArgumentException("source is not DormerBaseProperties. The source must be a dormer roof!");


			// Same order as CopyValuesTo but aimed at this instance: remember the type, copy base
			// values, copy dormer values, and rebuild the shaping only if the type changed.
			eDormerTypes oldTyp = mTyp;
			base.CopyValuesFrom (source);
			CopyDormerValues(this, src);
			if(mTyp != oldTyp)
				InitShaping();
		}

		public bool AddDialogPages(CyDialogPageArgs args) 
		{
			// Adds no pages itself. It fires the adding and added events with the same arguments
			// so listeners can supply pages, and it always reports success.
			AddDialogPagesEventArgs eva = new AddDialogPagesEventArgs (args);
			
			FireAddingDialogPages( eva);
			FireAddedDialogPages( eva);
			return true;
			}

		//#################################################################################################
		//ICyDialogPreviewProvider
		//#################################################################################################
		public object PreviewObject 
		{
			get { return previewObject; }
			// Any value that is not an AECRoofElement leaves previewObject null.
			set { previewObject = value as AECRoofElement; }
		}

		public virtual void CreatePreviewObject ()
		{
			// Does nothing without a preview control. The preview dormer is created once, built
			// from this object and stored as the control's Tag. The scene is then cleared and
			// refilled with a fresh visualization.
			if(preview3D != null) 
			{
				if(previewObject == null)
				{
					previewObject = new BaseDormer(this);
					preview3D.Tag = previewObject;
				}
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
				preview3D.ShowAll();
			}
		}

		public virtual void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs) 
		{
			try
			{
				if(preview3D != null) 
				{
					// A missing preview object is built from these properties. An existing one
					// receives the current data and change arguments through ApplyDataToObject.
					// Either way the scene is rebuilt and refreshed. Any exception is logged and
					// swallowed, so the dialog stays usable.
					if ( previewObject == null )
					{
						previewObject = new BaseDormer(this);
						preview3D.Tag = previewObject;
					}
					else
					{
						if ( previewObject != null)
							previewObject.ApplyDataToObject(this, eventArgs);
					}
					preview3D.Scene.ClearScene();
					preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
					preview3D.Refresh();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Error by updating preview object", ex.Message, LoggingType.Error);
			}
		}

		//#################################################################################################
		//ICyDialogDefaultsProvider
		//#################################################################################################
		public override bool ReadDefaults ( CyDialogDefaultsEventArgs eventArgs )
		{
			// The base result is not used and the method returns true. Without a category nothing
			// changes. Each option that is missing or has a null value resets its field to the
			// default, so a category without WIDTH sets mWidth to 3.
			bool res = base.ReadDefaults (eventArgs);
			CyConfigCategory category = eventArgs.ConfigCategory;
			if ( category != null )
			{

				eDormerTypes oldTyp = mTyp;
				// The type is read first and falls back to Shed, and the shaping is rebuilt only
				// when the type actually changed.
				CyConfigOption opt = category.Options["TYPE"];
				if ( opt!= null && opt.Value != null )
					mTyp = (eDormerTypes) opt.Value;
				else
					mTyp = eDormerTypes.Shed;
				if ( mTyp != oldTyp )
					InitShaping();

				opt = category.Options["WIDTH"];
				if ( opt!= null && opt.Value != null )
					mWidth = (double) opt.Value;
				else
					mWidth = 3;

				opt = category.Options["WITHWIDTHTOP"];
				if ( opt!= null && opt.Value != null )
					mWithWidthTop = (bool) opt.Value;
				else
					mWithWidthTop = false;

				opt = category.Options["WIDTHTOP"];
				if ( opt!= null && opt.Value != null )
					mWidthTop = (double) opt.Value;
				else
					mWidthTop = 3;

				opt = category.Options["PRICK"];
				if ( opt!= null && opt.Value != null )
					mPrick = (double) opt.Value;
				else
					mPrick = 1.0;

				opt = category.Options["CAPPED WING"];
				if ( opt!= null && opt.Value != null )
					mCappedWing = (bool) opt.Value;
				else
					mCappedWing = false;

				opt = category.Options["PRICKMAXRUNG"];
				if ( opt!= null && opt.Value != null )
					mMaxRungPrick = (double) opt.Value;
				else
					mMaxRungPrick = 0.001;
				
				opt = category.Options["EAVESBREAK"];
				if ( opt!= null && opt.Value != null )
					mEavesBreak = (bool) opt.Value;
				else
					mEavesBreak = false;

				opt = category.Options["SIDEOVERHANG"];
				if ( opt!= null && opt.Value != null )
					mSideOverhang = (double) opt.Value;
				else
					mSideOverhang = 0.2;
			}
			return true;
		}

		public override bool WriteDefaults ( CyDialogDefaultsEventArgs eventArgs )
		{
			// Writes the same keys that ReadDefaults reads, each lookup passing true as the second
			// argument. A key whose lookup still yields null is skipped. The method returns true
			// whatever the base returned.
			bool res = base.WriteDefaults (eventArgs);
			CyConfigCategory category = eventArgs.ConfigCategory;
			if ( category != null )
			{
				CyConfigOption opt;

				opt = category.Options["TYPE", true];
				if ( opt!= null)
					opt.Value = mTyp;

				opt = category.Options["WIDTH", true];
				if ( opt!= null)
					opt.Value = mWidth;

				opt = category.Options["WITHWIDTHTOP", true];
				if ( opt!= null)
					opt.Value = mWithWidthTop;

				opt = category.Options["WIDTHTOP", true];
				if ( opt!= null)
					opt.Value = mWidthTop;

				opt = category.Options["PRICK", true];
				if ( opt!= null)
					opt.Value = mPrick;

				opt = category.Options["CAPPED WING", true];
				if ( opt!= null)
					opt.Value = mCappedWing;

				opt = category.Options["PRICKMAXRUNG", true];
				if ( opt!= null)
					opt.Value = mMaxRungPrick;

				opt = category.Options["EAVESBREAK", true];
				if ( opt!= null)
					opt.Value = mEavesBreak;

				opt = category.Options["SIDEOVERHANG", true];
				if ( opt!= null)
					opt.Value = mSideOverhang;
			}
			return true;
		}

		//#################################################################################################
		//Implements: ICloneable/BaseObjectData
		//#################################################################################################
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone gets its own shaping object and its
			// own position vector.
			return new DormerBaseProperties (this);
		}

		//#################################################################################################
		//Implements: ISerializable
		//#################################################################################################
		public override void GetObjectData(SerializationInfo info, StreamingContext context) 
		{
			// Version 1 is always written, so a reader takes the branch that looks for EavesBreak
			// and SideOverhang.
			DataVersion = 1;
			base.GetObjectData(info, context);
			info.AddValue("LocalPosition", mLocalPosition);
			info.AddValue("Typ", mTyp);
			info.AddValue("Width",mWidth);
			info.AddValue("WithWidthTop",mWithWidthTop);
			info.AddValue("WidthTop",mWidthTop);
			info.AddValue("Prick",mPrick);
			info.AddValue("MaxRungPrick",mMaxRungPrick);
			info.AddValue("CappedWing",mCappedWing);
			info.AddValue("EavesBreak",mEavesBreak);
			info.AddValue("SideOverhang",mSideOverhang);

		}
		public override void OnDeserialization(object sender)
		{
			base.OnDeserialization(sender);
		}

		//#################################################################################################
		//Properties
		//#################################################################################################
		public RoofSection ParentSection 
		{
			get { return mParentSection; }
			set { mParentSection = value; }
		}

		/// <summary>
		/// Returns the same list as RoofSections under another name.
		/// </summary>
		public RoofSectionList TemplateRoofSections 
		{
			get { return base.RoofSections; }
		}

		public RoofStyleProperties ParentRoofProperties 
		{
			get 
			{
				// Returns null when there is no parent section, when its parent object is not a
				// BaseRoof, or when that roof's RoofProps is not a RoofStyleProperties.
				if(ParentSection != null) 
				{
					if(ParentSection.ParentObject is BaseRoof) 
					{
						return ((BaseRoof)ParentSection.ParentObject).RoofProps as RoofStyleProperties;
					}
				}
				return null;
			}
		}

		public double Width
		{
			get{return mWidth;}
			set{mWidth = value;}
		}

		public bool WithWidthTop
		{
			get{return mWithWidthTop;}
			set{mWithWidthTop = value;}
		}

		public double WidthTop
		{
			get{return mWidthTop;}
			set{mWidthTop = value;}
		}

		public bool CappedWing
		{
			get{return mCappedWing;}
			set{	mCappedWing = value;}
		}
		public eDormerTypes Typ
		{
			get{return mTyp;}
			set{mTyp = value;}
		}

		public Vector2 LocalPosition 
		{
			get { return mLocalPosition; }
			set { mLocalPosition = value; }
		}


		/// <summary>
		/// Front, left and right are fixed to indexes 0, 1 and 2, so they need at least three
		/// sections; CheckSections tests that count.
		/// </summary>
		public RoofSection SecFront 
		{
			get{return RoofSections[0];}
			set{RoofSections[0] = value;}
		}
		public RoofSection SecLeft 
		{
			get{return RoofSections[1];}
			set{RoofSections[1] = value;}
		}
		public RoofSection SecRight 
		{
			get{return RoofSections[2];}
			set{RoofSections[2] = value;}
		}

		public double Prick 
		{
			get {return mPrick;}
			set {mPrick = value;}
		}

		public double MaxRungPrick 
		{
			get {return mMaxRungPrick;}
			set {mMaxRungPrick = value;}
		}

		/// <summary>
		/// Read-only from outside; only InitShaping replaces it.
		/// </summary>
		internal DormerShaping Shaping
		{
			get { return mShaping; }
		}

		public bool EavesBreak
		{
			get{return mEavesBreak;}
			set{mEavesBreak = value;}
		}

		public double SideOverhang
		{
			get{return mSideOverhang;}
			set{mSideOverhang = value;}
		}
		/// <summary>
		/// Walks from the picked sub-node, or its parent when the node has no Tag, to a SolidObj,
		/// then to its RoofSection, then to the owning BaseDormer. Any missing link ends the
		/// handler silently, and exceptions are only logged.
		/// </summary>
		internal override void OnPreviewObjectPicked(object Sender, IObjectPickedEventArgs e)
		{
			try
			{
				BrivelinPreview preview = Sender as BrivelinPreview;
				if(preview == null)
					return;

				AECRoofElement aecObject;
				SolidObj solidObj;
				RoofSection section;
				BaseDormer parent;
				int index;

				if((e == null) || (e.SubNode == null))
					return;

				object obj = e.SubNode.Tag;
				if(obj == null) 
				{
					if(e.SubNode.Parent != null)
						obj = e.SubNode.Parent.Tag;
				}

				if(obj == null)
					return;

				aecObject = preview.Tag as AECRoofElement;
				if(aecObject == null)
					return;

				solidObj = obj as SolidObj;
				if(solidObj == null)
					return;

				section = solidObj.Tag as RoofSection;
				if(section == null)
					return;

				parent = section.ParentObject as BaseDormer;
				if(parent == null)
					return;

				// The section's position in the picked dormer's list picks the dialog page and the
				// preview material at the same index in this object's sections.
				index = parent.RoofProps.RoofSections.IndexOf(section);
				if(index < 0)
					return;

				
				if (RoofSections[index].DialogPage != null)
					RoofSections[index].DialogPage.PageNode.DialogPageContainer.SelectedPageNode = RoofSections[index].DialogPage.PageNode;
				aecObject.PreviewSetCurrentMaterial(index);
				Preview3D.Redraw();
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Clicks are ignored; only picking reacts.
		/// </summary>
		internal override void OnPreviewObjectClicked(object Sender, IObjectPickedEventArgs e)
		{
		}

		public bool CheckSections()
		{
			try
			{
				// With fewer than three sections the shaping gets one chance to set things up
				// through InitAECObject. The count is checked again afterwards, so true means at
				// least three sections exist.
				if (RoofSections == null  ||  RoofSections.Count < 3)
				{
					if(!InitAECObject())
						return false;
				}

				if(RoofSections == null || RoofSections.Count < 3)
					return false;

				return true;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Each shaping receives this instance. Any type not listed falls into the Gable case
		/// through the shared default label.
		/// </summary>
		private void InitShaping()
		{
			switch(mTyp)
			{
				case eDormerTypes.Shed:
					mShaping = new ShapingShed(this);
					break;
				default:
				case eDormerTypes.Gable:
					mShaping = new ShapingGable(this);
					break;
				case eDormerTypes.Hip:
					mShaping = new ShapingHip(this);
					break;
				case eDormerTypes.Triangle:
					mShaping = new ShapingTriangle(this);
					break;
				case eDormerTypes.Trapezoidal:
					mShaping = new ShapingTrapezoidal(this);
					break;
				case eDormerTypes.Eyebrow:
					mShaping = new ShapingEyebrow(this);
					break;
				case eDormerTypes.Arc:
					mShaping = new ShapingArc(this);
					break;
			}
		}

		internal bool InitAECObject()
		{
			try
			{
				// The three shaping steps run in this order. An exception in any of them is logged
				// as a warning and turns the result into false.
				mShaping.SetDefaults();
				mShaping.UpdateLocalValues();
				mShaping.SwitchDefinitions();

				return true;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Warning);
			}
			return false;
		}

		internal double GetDefaultValue(double L)
		{
			try
			{
				// Delegates to the current shaping and returns 0 if the shaping throws.
				return mShaping.GetDefaultValue(L);
			}
			catch(Exception ex)
			{
				Logging.Log(this, "Error by getting default value", ex.Message, LoggingType.Error);
				return 0;
			}
		}

		internal void SetReferenceEdges(Line3 L)
		{
			// The angle comes from the XY direction of L. For example, with L from (0,0,0) to
			// (5,0,0), Width 2 and local position (1,0), the rotation is zero and the front edge
			// ends up from (1,0,0) to (3,0,0).
			Vector3 v = L.p2-L.p1;
			Matrix34 mat = Matrix34.Translation(mLocalPosition.x,mLocalPosition.y,0.0)*
				Matrix34.RotationZ(-Util.Atan2(v.y,v.x))*Matrix34.Translation(L.p1.x,L.p1.y,L.p1.z);
			
		
			// The edges are first set in the dormer's own frame: front along x from 0 to Width,
			// left from (0,1) down to the origin, right from (Width,0) up to (Width,1).
			SecFront.ReferenceEdge =  ( new Line3(0.0,0.0,0.0,Width,0.0,0.0));
			SecLeft.ReferenceEdge =  (new Line3(0.0,1.0,0.0,0.0,0.0,0.0));
			SecRight.ReferenceEdge = ( new Line3(Width,0.0,0.0,Width,1.0,0.0));

			// Every section in the list is transformed, and the points are overwritten in place on
			// the edge objects assigned just above.
			foreach(RoofSection section in RoofSections)
			{
				section.ReferenceEdge.p1 = mat.MultPoint(section.ReferenceEdge.p1);
				section.ReferenceEdge.p2 = mat.MultPoint(section.ReferenceEdge.p2);
			}
		}
	}
}
