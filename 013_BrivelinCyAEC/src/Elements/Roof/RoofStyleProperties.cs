/*
 * Holds the editable properties of a roof style and builds the templates used for its purlins and
 * collar beams. RoofStyleProperties keeps a closed base polygon and rebuilds the RoofSections list
 * from it, with one section per edge. It feeds a BaseRoof preview into Preview3D and maps picks in
 * that preview back to a section, its dialog page and its material slot. TemplateCollarBeam and
 * TemplatePurlin are value holders that copy, clone and serialize their fields. TemplatePurlin can
 * also read and write its values in a configuration category named by CatName.
 * TemplatePurlinCollection is a typed list whose Clone copies every purlin.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using GarmeZo;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CyGUI.Base;
using Brivelin.Preview;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// The base polygon is stored here, while the sections derived from it are reached through
	/// this.RoofSections. CreateBasePolygon keeps the two in step by clearing and refilling the
	/// list whenever the polygon is replaced.
	/// </summary>
	[Serializable()]
	public class RoofStyleProperties : RoofStyleBaseProperties, ICyDialogPageProvider, ICyDialogPreviewProvider
	{
		#region private member
		/// <summary>
		/// Holds the cleaned polygon with its first point repeated at the end. It is private to
		/// this class, so the Type-only constructor leaves it null until a copy or deserialization
		/// sets it.
		/// </summary>
		private Poly3 basePolygon;
		#endregion
		#region Constructor

		#region public RoofStyleProperties(type)
		/// <summary>
		/// Does not call CreateBasePolygon, so no polygon or sections are built here.
		/// </summary>
		public RoofStyleProperties(Type baseType) :
			base(baseType, 0)
		{
            preferedPageDialog = PageDialogType.Overview;
		} // RoofStyleProperties(type)
		#endregion public RoofStyleProperties(type)

		#region public RoofStyleProperties(type,subtype)
		/// <summary>
		/// Builds a default 10 by 8 rectangle centred on the origin in the z=0 plane. Once
		/// CreateBasePolygon appends the first corner again, there are five points and four edges
		/// of lengths 10, 8, 10 and 8.
		/// </summary>
		public RoofStyleProperties(Type baseObjectType, int subType) :
			base(baseObjectType, subType)
		{
			Poly3 p = new Poly3();
			p.Closed = true;
			p.Points.Add(new Vector3(-5, -4, 0));
			p.Points.Add(new Vector3(5, -4, 0));
			p.Points.Add(new Vector3(5, 4, 0));
			p.Points.Add(new Vector3(-5, 4, 0));
			CreateBasePolygon(p);
            preferedPageDialog = PageDialogType.Overview;
		} // RoofStyleProperties(type,subtype)
		#endregion public RoofStyleProperties(type,subtype)

		#region public RoofStyleProperties()
		/// <summary>
		/// Takes the BaseRoof type with subtype 0 and so starts from the default rectangle.
		/// </summary>
		public RoofStyleProperties():
			this(typeof(BaseRoof), 0)
		{
		} // RoofStyleProperties()
		#endregion public RoofStyleProperties()

		#region public RoofStyleProperties(polygon,source)
		/// <summary>
		/// Copies every value from source first, then calls CreateBasePolygon. In this order the
		/// new polygon and its freshly built sections replace the polygon just cloned from source.
		/// </summary>
		public RoofStyleProperties(Poly3 newPolygon, RoofStyleProperties source):
			base(typeof(BaseRoof),0)
		{
			CopyValuesFrom(source);
			CreateBasePolygon(newPolygon);
            preferedPageDialog = PageDialogType.Overview;
		} // RoofStyleProperties(polygon,source)
		#endregion public RoofStyleProperties(polygon,source)

		#region public RoofStyleProperties(source)
		/// <summary>
		/// The copy ends with a clone of source's polygon through CopyValuesFrom, so the two
		/// objects never share one Poly3.
		/// </summary>
		public RoofStyleProperties(RoofStyleProperties source): 
			base(source)
		{
			CopyValuesFrom(source);
		} // RoofStyleProperties(source)
		#endregion public RoofStyleProperties(source)

		#region public RoofStyleProperties(SerializationInfo info,StreamingContext context)
		/// <summary>
		/// The key must match the one written in GetObjectData. Sections are reconciled later in
		/// OnDeserialization, once the whole object graph exists.
		/// </summary>
		public RoofStyleProperties(SerializationInfo info,StreamingContext context):
			base(info,context) 
		{
			basePolygon = (Poly3)info.GetValue("basePolygon",typeof(Poly3));
		}//  RoofStyleProperties(SerializationInfo info,StreamingContext context)
		#endregion public RoofStyleProperties(SerializationInfo info,StreamingContext context)

		#endregion Constructor

		#region public override void CopyValuesTo(CyDialogData destination)
		/// <summary>
		/// Throws on null and does nothing when copying to itself. A destination of any other type
		/// is skipped entirely, including the base-class copy. The polygon is written into the
		/// destination's existing Poly3 instance rather than replacing it, and the base class
		/// copies last.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("RoofStyleProperties.CopyValuesTo: destination may not be null");
			}

			if (destination == this)
			{
				return;
			}

			RoofStyleProperties destVal = destination as RoofStyleProperties;
			if (destVal == null)
			{
				return;
			}

			if (basePolygon != null)
				basePolygon.CopyValuesTo( destVal.basePolygon );

			// base class called last
			base.CopyValuesTo(destination);
		} // CopyValuesTo(destination)
		#endregion public override void CopyValuesTo(CyDialogData destination)

		#region public override void CopyValuesFrom(CyDialogData source)
		/// <summary>
		/// The same guards as CopyValuesTo apply. The source polygon is cloned so the two styles
		/// stay independent; a null source polygon leaves this object's own polygon unchanged.
		/// </summary>
		public override void CopyValuesFrom(CyDialogData source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("RoofStyleProperties.CopyValuesFrom: source may not be null");
			}

			if (source == this)
			{
				return;
			}

			RoofStyleProperties sourceVal = source as RoofStyleProperties;
			if (sourceVal == null)
			{
				return;
			}

			if (sourceVal.basePolygon != null)
			{
				basePolygon = sourceVal.basePolygon.Clone() as Poly3;
			}

			// base class called last
			base.CopyValuesFrom(source);
		} // CopyValuesFrom(source)
		#endregion public override void CopyValuesFrom(CyDialogData source)

		#region public bool AddDialogPages(CyDialogPageArgs args)
		/// <summary>
		/// Adds no pages itself: handlers of the raised event add them through the wrapped args. It
		/// always returns true.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(eventArgs);

			return true;
		} // AddDialogPages(args)
		#endregion public bool AddDialogPages(CyDialogPageArgs args)

		#region public void CreatePreviewObject()
		/// <summary>
		/// Creates and rebuilds the BaseRoof only on the first call. Storing it in Preview3D.Tag
		/// lets OnPreviewObjectPicked find it again. Every call clears the scene, adds a fresh
		/// visualization and shows the whole scene.
		/// </summary>
		public void CreatePreviewObject()
		{
			if (Preview3D != null)
			{
				if (previewObject == null)
				{
					previewObject = new BaseRoof(this, true);
					bool result = previewObject.Rebuild();
					Preview3D.Tag = previewObject;
				}

				Preview3D.Scene.ClearScene();
				Preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
				Preview3D.ShowAll();
			} // if Preview3D != null
		} // CreatePreviewObject()
		#endregion public void CreatePreviewObject()

		#region public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		/// <summary>
		/// An existing preview receives only the change described by eventArgs through
		/// ApplyDataToObject. Refresh is used instead of ShowAll, so the current view is kept.
		/// </summary>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			// check for the preview control
			if (Preview3D != null)
			{
				// if there is no preview object yet, create a new one
				if (previewObject == null)
				{
					previewObject = new BaseRoof(this, true);
					Preview3D.Tag = previewObject;
				}
				else
				{
					previewObject.ApplyDataToObject(this, eventArgs);
				}

				Preview3D.Scene.ClearScene();
				Preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
				Preview3D.Refresh();
			} // if Preview3D != null
		} // UpdatePreviewObject(eventArgs)
		#endregion public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)

		#region public override void GetObjectData(SerializationInfo info, StreamingContext context)
		/// <summary>
		/// Base members are stored first; "basePolygon" must stay the same key the deserialization
		/// constructor reads.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// call base class function to store base class members 
			base.GetObjectData(info,context);
			// Store the items, which are unique for each instance
			info.AddValue("basePolygon",basePolygon);
		} // GetObjectData(info,context)
		#endregion public override void GetObjectData(SerializationInfo info, StreamingContext context)

		#region public override void OnDeserialization(object sender)
		/// <summary>
		/// Runs after the whole graph is restored, so JustifyRoofSections sees the final polygon
		/// and section data.
		/// </summary>
		public override void OnDeserialization(object sender)
		{
			JustifyRoofSections();
		} // OnDeserialization(sender)
		#endregion public override void OnDeserialization(object sender)

		#region public override object Clone()
		/// <summary>
		/// Goes through the copy constructor, so the clone gets its own copy of the polygon.
		/// </summary>
		public override object Clone()
		{
			return new RoofStyleProperties( this );
		} // Clone()
		#endregion public override object Clone()

		#region public object PreviewObject
		/// <summary>
		/// The setter stores null for any value that is not an AECRoofElement.
		/// </summary>
		public object PreviewObject
		{
			get { return previewObject; }
			set { previewObject = value as AECRoofElement; }
		} // PreviewObject
		#endregion public object PreviewObject

		#region public Poly3 BasePolygon
		/// <summary>
		/// Read-only; the polygon changes only through CreateBasePolygon, copying or
		/// deserialization.
		/// </summary>
		public Poly3 BasePolygon
		{
			get { return basePolygon; }
		} // BasePolygon
		#endregion public Poly3 BasePolygon

		#region internal override void OnPreviewObjectPicked(object objPreview3D,IObjectPickedEventArgs eventArgs)
		/// <summary>
		/// Maps a picked scene node to a section. The node's Tag, or failing that its parent's Tag,
		/// must be a SolidObj whose Tag is a RoofSection held in RoofSections. Its index then
		/// selects that section's dialog page and picks the material to highlight on the preview
		/// stored in p.Tag. Any exception is logged as a warning and not rethrown.
		/// </summary>
		internal override void OnPreviewObjectPicked(object objPreview3D,IObjectPickedEventArgs eventArgs)
		{
			try
			{
				BrivelinPreview p = objPreview3D as BrivelinPreview;
				if(p!=null)
				{
					if (eventArgs != null && eventArgs.SubNode != null)
					{
						object source = eventArgs.SubNode.Tag;
						if (source == null)
						{
							if (eventArgs.SubNode.Parent != null)
							{
								source = eventArgs.SubNode.Parent.Tag;
							}
						}
						if (source != null)
						{
							AECRoofElement aec = p.Tag as AECRoofElement;
							if (aec != null)
							{								
								SolidObj solidObj = source as SolidObj;
								if (solidObj != null)
								{
									RoofSection obj = solidObj.Tag as RoofSection;
									if (obj != null)
									{
										// Sections from another style give -1 and are ignored. The
										// same index is used both as the list position and as the
										// material slot.
										int currentIdx = this.RoofSections.IndexOf(obj);
										if(currentIdx >= 0)
										{		
											CyDialogPage roofSectionPage = this.RoofSections[currentIdx].DialogPage;
											if (roofSectionPage != null)
												roofSectionPage.PageNode.DialogPageContainer.SelectedPageNode = roofSectionPage.PageNode;

											aec.PreviewSetCurrentMaterial(currentIdx);
											Preview3D.Redraw();
										}
									}
								}
								
							}
						}
					}
				}
			}
			catch(Exception exc)
			{
				Logging.Log(this, exc.StackTrace, LoggingType.Warning);
			}
		}//OnPreviewObjectPicked()
		#endregion internal override void OnPreviewObjectPicked(object objPreview3D,IObjectPickedEventArgs eventArgs)

		#region public void SetRoofSectionTransparent(ISceneNode parentNode, RoofSection clickedSection)
		/// <summary>
		/// Looks only at direct children of parentNode. Children whose SolidObj tag carries a
		/// RoofSection become transparent when it equals clickedSection and opaque otherwise, and
		/// other children are left as they are.
		/// </summary>
		public void SetRoofSectionTransparent(ISceneNode parentNode, RoofSection clickedSection)
		{
			int i;
			for (i = 0; i < parentNode.ChildCount; i++)
			{
				ISceneNode child = parentNode.GetChild(i);
				SolidObj solid = child.Tag as SolidObj;
				if (solid != null)
				{
					RoofSection section = solid.Tag as  RoofSection;
					if (section != null)
					{
						if (section.Equals(clickedSection))
						{
							child.Transparent = true;
						}
						else
						{
							child.Transparent = false;
						}
					}
				}
			}
		}//SetRoofSectionTransparent()
		#endregion public void SetRoofSectionTransparent(ISceneNode parentNode, RoofSection clickedSection)

		#region protected void CreateBasePolygon(Poly3 newPolygon)
		/// <summary>
		/// Clears the sections, removes aligning points through the GarmeZo wrapper and appends the
		/// first point so the polygon walks back to its start. It then adds one RoofSection per
		/// edge longer than 0.0001 and justifies them.
		/// </summary>
		protected void CreateBasePolygon(Poly3 newPolygon)
		{
			this.RoofSections.Clear();
			GarmeZo.C1Poly3W poly = new GarmeZo.C1Poly3W( newPolygon );
			basePolygon = new Poly3( (Poly3)poly.DeleteAligningPoints() );
			// Apparently it is appreciated by some users, that the polygon-points define
			// something like a "walking" and not a "jumping" polygon, so we add the 
			// first point at the end of the pointcollection
			basePolygon.Points.Add(((Poly3)poly).Points[0]);
			// The bound is Count - 1 because the last point repeats the first. For example, a
			// square with one extra midpoint has 5 points, 4 after cleaning and 5 with the closing
			// point, which gives edges 0 to 3.
			for (int i = 0; i < ((Poly3)basePolygon).Points.Count - 1; i++)
			{
				Line3 l = ((Poly3)basePolygon).GetEdge(i); 

				// Shorter edges create no section and are only traced, so the section count can be
				// lower than the edge count.
				if( l.Length > 0.0001)
				{
					int ii = this.RoofSections.Add(new RoofSection( (Line3)l ));
				}
				else
				{
					System.Diagnostics.Trace.WriteLine("Poly3 contains at least one 3D-line with a length below 0.0001");
				}
			}

			JustifyRoofSections();
		}//CreateBasePolygon()
		#endregion protected void CreateBasePolygon(Poly3 newPolygon)
	}//RoofStyleProperties

	#region TemplateCollarBeam

	/// <summary>
	/// A plain holder for collar-beam height, width and minimum height, with defaults 0.2, 0.1 and
	/// 2.9. Serialization keys equal the field names.
	/// </summary>
	[Serializable()]
	public class TemplateCollarBeam : ICloneable ,ISerializable
	{
		double mHeight = 0.2;		// height of the collar beam 	
		double mWidth  = 0.1;
		double mUpHeight = 2.9;		// minimum height of collar beams

		#region Constructor
		public TemplateCollarBeam()
		{
		}//TemplateCollarBeam()		

		/// <summary>
		/// CopyValuesFrom reads src directly, so a null src throws here.
		/// </summary>
		public TemplateCollarBeam(TemplateCollarBeam src)
		{
			CopyValuesFrom(src);
		}//TemplateCollarBeam(src)
		#endregion

		#region Serializable() ,Clone()
		/// <summary>
		/// The keys must match those written by GetObjectData.
		/// </summary>
		public TemplateCollarBeam(SerializationInfo info,StreamingContext context)
		{
			mHeight = (double)info.GetValue("mHeight",typeof(double));			
			mWidth  = (double)info.GetValue("mWidth", typeof(double));
			mUpHeight = (double)info.GetValue("mUpHeight",typeof(double));
		}//TemplateCollarBeam

		public void GetObjectData(SerializationInfo info,StreamingContext context)
		{
			info.AddValue("mHeight",mHeight);
			info.AddValue("mWidth" ,mWidth);	
			info.AddValue("mUpHeight",mUpHeight);
		}//GetObjectData

        /// <summary>
        /// All three fields are doubles, so the clone shares nothing with the original.
        /// </summary>
        public Object Clone()
        {
            return new TemplateCollarBeam(this);
        }//Clone()
	    #endregion

		#region public properties ...
		public double Height
		{
			get
			{
				return mHeight;
			}

			set
			{
				mHeight = value;
			}
		}//Height

		public double Width
		{
			get
			{
				return mWidth;
			}

			set
			{
				mWidth = value;
			}
		}//Width

		public double UpHeight
		{
			get
			{
				return mUpHeight;
			}

			set
			{
				mUpHeight = value;
			}
		}//UpHeight

		#endregion public properties
		
		public void CopyValuesFrom(TemplateCollarBeam src)
		{
			this.mHeight = src.mHeight;
			this.mWidth = src.mWidth;
			this.mUpHeight = src.mUpHeight;
		}//CopyValuesFrom(src)
	}//TemplateCollarBeam
	#endregion TemplateCollarBeam

	#region TemplatePurlin
	/// <summary>
	/// Ten fields are serialized. The crease link, material id, tag and category name are not, so
	/// after deserialization their field initializers apply: null, -1, null and null, which makes
	/// CatName report its default. Copying and cloning carry all fourteen fields.
	/// </summary>
	[Serializable()]
	public class TemplatePurlin : ICloneable, ISerializable , ICyDialogDefaultsProvider
	{
		#region local vars

		private bool mToCreate = true;
		/// <summary>
		/// x is the width and y the height, as the "mWidth" and "mHeight" options in ReadDefaults
		/// and WriteDefaults show. GetHorizInterRay uses y and ComputeAxis uses x.
		/// </summary>
		private Vector2 mSize = new Vector2(0.12,0.22);	// size of the surface , given by the cross sectional beam profile 			
		private double mPlumbDis = 0.15;			// distance in direction normal to inclination
		private double mSuppHeight = 0.5;			// Height in verical direction of post 
		private double mGroundDist = 0.2;			// Distance between Surface and Highest Point , used when using fixed distance
		private double mAngleX = 0;					// Rotation in X around self 

		private ePurlinLocationType mLocationTyp	= ePurlinLocationType.eVertical;		
		private ePurlinAlignment mAlignment			= ePurlinAlignment.eFixPlumbDistance;	// wether upper or lower edge should be optimized
        private ePurlinBurrType mBurrTyp = ePurlinBurrType.eNothing;		// round the lower edge , fill the gap , 
		private string mName = "Default";		
		private RoofCrease mCreaseData = null;
		/// <summary>
		/// The public MatID property only reads this; -1 remains unless the four-argument
		/// constructor or a copy sets it.
		/// </summary>
		internal int mMatID = -1;
		private object mTag = null;
		/// <summary>
		/// Null means CatName falls back to "Default Trapezes".
		/// </summary>
		private string mCatName = null;
		#endregion

		#region constructor
		public TemplatePurlin()
		{
		}

		/// <summary>
		/// Size, ground distance, angle and enum choices keep their field defaults.
		/// </summary>
		public TemplatePurlin(RoofCrease parent,string name, double suppHeight, double plumbDis, int matID)
		{
			mCreaseData = parent;
			mName = name;
			mSuppHeight = suppHeight;
			mPlumbDis = plumbDis;
			mMatID = matID;
		}//TemplatePurlin()		

		/// <summary>
		/// The copy shares the crease and tag references but gets its own Size vector.
		/// </summary>
		public TemplatePurlin( TemplatePurlin src)
		{            
			CopyMembers( this, src );
		}//TemplatePurlin()	
	
		/// <summary>
		/// The keys must match GetObjectData; fields not read here keep their initializers.
		/// </summary>
		public TemplatePurlin(SerializationInfo info,StreamingContext context)
		{
			mToCreate = (bool)info.GetValue("mToCreate",typeof(bool));
			mAngleX = (double)info.GetValue("mAngleX",typeof(double));			
			mBurrTyp = (ePurlinBurrType)info.GetValue("mBurrTyp",typeof(ePurlinBurrType));
			mPlumbDis = (double)info.GetValue("mPlumbDis",typeof(double));
			mSize = (Vector2)info.GetValue("mSize",typeof(Vector2));
			mSuppHeight = (double)info.GetValue("mSuppHeight",typeof(double));
			mLocationTyp = (ePurlinLocationType)info.GetValue("mLocationTyp",typeof(ePurlinLocationType));
			mGroundDist = (double)info.GetValue("mGroundDist",typeof(double));
			mName = (string)info.GetValue("mName",typeof(string));
			mAlignment = (ePurlinAlignment)info.GetValue("mAlignment",typeof(ePurlinAlignment));
		}//TemplatePurlin
		#endregion

		#region ICyDialogDefaultsProvider Members
		/// <summary>
		/// Each option that is missing or null resets its field to the field's initial default
		/// instead of keeping the current value. A missing sub-category leaves every field
		/// untouched and still returns true; false is returned only when no ConfigCategory is
		/// given.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool retVal = true;
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat != null)
			{
				CyConfigCategory myCat = cat.FindCategory( CatName );
				if (myCat != null)
				{
					CyConfigOption option;

					option = myCat.Options["mToCreate"];
					if (option != null && option.Value != null)
						mToCreate = (bool)option.Value;
					else
						mToCreate = true;

					option = myCat.Options["mWidth"];
					if (option != null && option.Value != null)
						mSize.x = (double)option.Value;
					else
						mSize.x = 0.12;

					option = myCat.Options["mHeight"];
					if (option != null && option.Value != null)
						mSize.y = (double)option.Value;
					else
						mSize.y = 0.22;

					option = myCat.Options["mPlumbDis"];
					if (option != null && option.Value != null)
						mPlumbDis = (double)option.Value;
					else
						mPlumbDis = 0.15;

					option = myCat.Options["mSuppHeight"];
					if (option != null && option.Value != null)
						mSuppHeight = (double)option.Value;
					else
						mSuppHeight = 0.5;

					option = myCat.Options["mGroundDist"];
					if (option != null && option.Value != null)
						mGroundDist = (double)option.Value;
					else
						mGroundDist = 0.2;

					option = myCat.Options["mAngleX"];
					if (option != null && option.Value != null)
						mAngleX = (double)option.Value;
					else
						mAngleX = 0.0;

					option = myCat.Options["mLocationTyp"];
					if (option != null && option.Value != null)
						mLocationTyp = (ePurlinLocationType)option.Value;
					else
						mLocationTyp = ePurlinLocationType.eVertical;

					option = myCat.Options["mBurrTyp"];
					if (option != null && option.Value != null)
						mBurrTyp = (ePurlinBurrType)option.Value;
					else
						mBurrTyp = ePurlinBurrType.eNothing;

					option = myCat.Options["mAlignment"];
					if (option != null && option.Value != null)
						mAlignment = (ePurlinAlignment)option.Value;
					else
						mAlignment = ePurlinAlignment.eFixPlumbDistance;

					option = myCat.Options["mName"];
					if (option != null && option.Value != null)
						mName = (string)option.Value;
					else
						mName = "Default";
				}
			}//ENDIF Cat != null
			else 
			{
				retVal = false;
			}

			return retVal;
		}//ReadDefaultValues()

		/// <summary>
		/// Creates the sub-category when it is missing and writes each option only when the indexer
		/// called with true returns one. Enums are stored as int, and ReadDefaults casts them back.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{		
			bool retVal = true;
			CyConfigCategory cat = eventArgs.ConfigCategory;
			if (cat != null)
			{
				CyConfigCategory myCat = cat.FindCategory( CatName );
				if (myCat == null)
				{
					// there is no such category in the config so create one
					myCat = new CyConfigCategory( CatName );
					int res = cat.Categories.Add( myCat ); 
				}

				CyConfigOption option;

				option = myCat.Options["mToCreate", true];
				if (option != null) option.Value = mToCreate;

				option = myCat.Options["mWidth", true];
				if (option != null) option.Value = mSize.x;

				option = myCat.Options["mHeight", true];
				if (option != null) option.Value = mSize.y;
				
				option = myCat.Options["mPlumbDis", true];
				if (option != null) option.Value = mPlumbDis;
				
				option = myCat.Options["mSuppHeight", true];
				if (option != null) option.Value = mSuppHeight;

				option = myCat.Options["mGroundDist", true];
				if (option != null) option.Value = mGroundDist;

				option = myCat.Options["mAngleX", true];
				if (option != null) option.Value = mAngleX;

				option = myCat.Options["mLocationTyp", true];
				if (option != null) option.Value = (int)mLocationTyp;

				option = myCat.Options["mBurrTyp", true];
				if (option != null) option.Value = (int)mBurrTyp;

				option = myCat.Options["mAlignment", true];
				if (option != null) option.Value = (int)mAlignment;

				option = myCat.Options["mName", true];
				if (option != null) option.Value = mName;
				
			}//ENDIF Cat != null
			else
			{
				retVal = false;
			}

			return retVal;
		}//WriteDefaultValues()
		#endregion 

		#region ISerializable
		/// <summary>
		/// Writes the ten serialized fields under keys that match the deserialization constructor.
		/// </summary>
		public void GetObjectData(SerializationInfo info,StreamingContext context)
		{
			info.AddValue("mToCreate",mToCreate);
			info.AddValue("mAngleX",mAngleX);			
			info.AddValue("mBurrTyp",mBurrTyp);			
			info.AddValue("mPlumbDis",mPlumbDis);			
			info.AddValue("mSize",mSize);		
			info.AddValue("mSuppHeight",mSuppHeight);
			info.AddValue("mLocationTyp",mLocationTyp);			
			info.AddValue("mGroundDist",mGroundDist);		
			info.AddValue("mName",mName);
			info.AddValue("mAlignment",mAlignment);
		}//GetObjectData
		#endregion ISerializable

		#region Clone()
        /// <summary>
        /// Copies every field. mSize is cloned, which also shows Vector2 is a reference type, while
        /// the crease and tag objects are shared between source and destination.
        /// </summary>
        private static void CopyMembers(TemplatePurlin destination, TemplatePurlin source)
        {
            destination.mAngleX = source.mAngleX;
            destination.mBurrTyp = source.mBurrTyp;
            destination.mCreaseData = source.mCreaseData;
            destination.mGroundDist = source.mGroundDist;
            destination.mLocationTyp = source.mLocationTyp;
            destination.mMatID = source.mMatID;
            destination.mName = source.mName;
            destination.mPlumbDis = source.mPlumbDis;
            destination.mSize = source.mSize.Clone() as Vector2;
            destination.mSuppHeight = source.mSuppHeight;
            destination.mTag = source.mTag;
            destination.mToCreate = source.mToCreate;
            destination.mAlignment = source.mAlignment;
            destination.mCatName = source.mCatName;
        }//CopyMembers(destination,source)

        /// <summary>
        /// Failures, such as a null src, are logged and swallowed; fields copied before the failure
        /// stay changed.
        /// </summary>
        public void CopyValuesFrom(TemplatePurlin src)
        {
            try
            {
                CopyMembers(this, src);
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Warning);
            }
		}//CopyValuesFrom(src)

		public Object Clone()
		{
			return new TemplatePurlin(this);
		}//Clone()
		#endregion

		#region public accessors
		public int MatID
		{
			get
			{
				return mMatID;
			}
		}//MatID

		public RoofCrease ParentCrease
		{
			get
			{
				return mCreaseData;
			}

			set
			{
				mCreaseData = value;
			}
		}//ParentCrease;

		public object Tag
		{
			get
			{
				return mTag;
			}

			set
			{
				mTag = value;
			}
		}//Tag;

		public double PlumbDis
		{
			get
			{
				return mPlumbDis;
			}

			set
			{
				mPlumbDis = value;
			}
		}//PlumbDis

		/// <summary>
		/// Both getter and setter hand out the live Vector2, so changing the returned object
		/// changes the template.
		/// </summary>
		public Vector2 Size
		{
			get
			{
				return mSize;
			}

			set
			{
				mSize = value;
			}
		}//Size

		public bool ToCreate
		{
			get
			{
				return mToCreate;
			}
			
			set
			{
				mToCreate = value;
			}
		}//ToCreate

		public double SuppHeight
		{
			get
			{
				return mSuppHeight;
			}

			set
			{
				mSuppHeight = value;
			}
		}//SuppHeight

		public string Name
		{
			get
			{
				return mName;
			}
			
			set
			{
				mName = value;
			}
		}//Name

		public double GroundDist
		{
			get
			{
				return mGroundDist;
			}

			set
			{
				mGroundDist = value;
			}
		}//GroundDist

		public ePurlinLocationType LocationType
		{
			get
			{
				return mLocationTyp;
			}
			
			set
			{
				mLocationTyp = value;
			}
		}//LocationType	
		
		public ePurlinAlignment Alignment
		{
			get
			{
				return mAlignment;
			}

			set
			{
				mAlignment = value;
			}
		}//Alignment

		public ePurlinBurrType BurrType
		{
			get
			{
				return mBurrTyp;
			}

			set
			{
				mBurrTyp = value;
			}
		}//BurrType

		public double AngleX
		{
			get
			{
				return mAngleX;
			}

			set
			{
				mAngleX = value;
			}	
		}//AngleX		
				
		/// <summary>
		/// Names the configuration sub-category used by ReadDefaults and WriteDefaults.
		/// </summary>
		public string CatName
		{
			get
			{				
				return mCatName == null ? "Default Trapezes" : mCatName;
			}
			set
			{
				mCatName = value;
			}			
		}//Category
		#endregion public accessors

		#region GetHorizInterRay(p)
		/// <summary>
		/// Returns a ray starting at height SuppHeight + Size.y + PlumbDis / cos(Pitch), pointing
		/// opposite the plane normal projected onto the xy plane. Math.Cos expects Pitch in
		/// radians, and ParentCrease must be set. With the defaults and a pitch of 0.5236 this
		/// gives 0.5 + 0.22 + 0.15 / 0.866 ≈ 0.893.
		/// </summary>
		public RayXYZ GetHorizInterRay(PlanePN p)
		{			
			double upDis = this.SuppHeight + this.Size.y + this.PlumbDis / Math.Cos(this.ParentCrease.Pitch);
			Vector3 d = new Vector3(p.Normal.x,p.Normal.y,0);						

			// A plane whose normal is vertical has no horizontal direction, so null is returned.
			if (d.Length < 1e-8) 
				return null;

			return new RayXYZ(false,new Vector3(0,0,upDis),Vector3.Normalize(d) * -1.0); 
					
		}
		#endregion GetHorizInterRay(p)
	}//TemplatePurlin
	#endregion TemplatePurlin

	#region TemplatePurlinRidge

	/// <summary>
	/// Fixes the support height at 0 and keeps the other constructor values.
	/// </summary>
	public class TemplatePurlinRidge : TemplatePurlin
	{
		public TemplatePurlinRidge(RoofCrease parent,string name, double plumbDis, int matID)
			:base(parent,name,0,plumbDis,matID)
		{
		}
	
		#region ComputeAxis(edge)
		/// <summary>
		/// Moves both surface planes into a frame built from the edge and pushes each inward by
		/// PlumbDis. Their intersection gives the offset v. Two planes through the origin and
		/// through (0, Size.x, 0) then give the profile vector size. The result starts at the edge
		/// start minus size plus v, runs along the edge and is tagged with this template. Parallel
		/// planes or any exception give null.
		/// </summary>
		public RayXYZ ComputeAxis(GarmeZoEdge edge)
		{
			try
			{
				// It takes into account the ridge- purlin offset and the profile style
				GarmeZoEdgeInfo info = edge.Info;
				GarmeZoSurface S1 = info.ParentSurface;
				GarmeZoSurface S2 = info.NeighbourSurface;

				Matrix34 m = Matrix34.FromTwoPoints(new Vector3(edge),new Vector3(edge.P2));											
				Matrix34 im = Matrix34.Invert(m);

				PlanePN P1 = new PlanePN( S1.Points[0],
					                      S1.GetPolygonPlane().Normal ) * im;
				PlanePN P2 = new PlanePN( S2.Points[0],
					                      S2.GetPolygonPlane().Normal )  * im;				

				P1.InParallelDisplace( - PlumbDis );
				P2.InParallelDisplace ( - PlumbDis );

				RayXYZ inter = RayXYZ.GetInterRay(P1,P2);

				if (inter == null)
					return null;

				// this is the ray of the projected interseciton of P1 and P2 into the roof profile
				Vector3 v = m.MultNormalNotNormalize(inter.Org);

				PlanePN GP2 = new PlanePN (new Vector3(0,0,0), P1.Normal);
				PlanePN GP1 = new PlanePN (new Vector3(0,Size.x,0),P2.Normal);				

				// This is the ray , where the Size vector lies :
				Vector3 size = new Vector3(RayXYZ.GetInterRay(GP2,GP1).Org);

				// Flips the vector so its local z is not negative and it points the same way
				// however the plane intersection came out.
				if (size.z < -0.0001)
					size *= -1;

				size = m.MultNormalNotNormalize(size);

                return new RayXYZ(false, new Vector3(edge) - size + v, new Vector3(edge.P2 - (Vector3)edge),this);
				
			}
			catch(Exception exc) 
			{
				Logging.Log(this,exc.StackTrace,LoggingType.Warning);
				return null;
			}
		}//ComputeAxis()
		#endregion ComputeAxis(edge)
	}//TemplatePurlinRidge
	#endregion TemplatePurlinRidge

	#region TemplatePurlinCollection

	/// <summary>
	/// A typed CollectionBase. Clone copies each purlin, while AddRange adds the same instances.
	/// </summary>
	[Serializable()]
	public class TemplatePurlinCollection : CollectionBase, ICloneable 
	{
		#region Constructor

		#region TemplatePurlinCollection()
		public TemplatePurlinCollection()
		{
		} // TemplatePurlinCollection()
		#endregion TemplatePurlinCollection()

		#endregion Constructor

		#region public object Clone()
		public object Clone()
		{
			TemplatePurlinCollection retVal = new TemplatePurlinCollection();

			IEnumerator myEnumerator = GetEnumerator();

			try
			{
				while ( myEnumerator.MoveNext() )
				{
					TemplatePurlin c = (TemplatePurlin)myEnumerator.Current;

					// Each copy goes through CopyMembers, so it keeps shared crease and tag
					// references but gets its own Size.
					retVal.Add( c.Clone() as TemplatePurlin );
				}
			}
			finally
			{
				IDisposable disposable = myEnumerator as IDisposable;
				
				if( disposable != null )
					disposable.Dispose();
			}

			return retVal;
		} // Clone()
		#endregion public object Clone()

		#region public int Add(TemplatePurlin obj)
		public int Add(TemplatePurlin obj)
		{
			return List.Add(obj);
		} // Add()
		#endregion public int Add(TemplatePurlin obj)

		#region public void AddRange(TemplatePurlinCollection Col)
		/// <summary>
		/// Adds references, not copies, so both collections then hold the same purlin objects.
		/// </summary>
		public void AddRange(TemplatePurlinCollection col)
		{
			IEnumerator myEnumerator = col.GetEnumerator();
			
			try
			{
				while ( myEnumerator.MoveNext() )
				{
					TemplatePurlin c = (TemplatePurlin)myEnumerator.Current;
					Add( c );
				}
			}
			finally
			{
				IDisposable disposable = myEnumerator as IDisposable;
				
				if( disposable != null )
					disposable.Dispose();
			}
		}//Addrange(col)
		#endregion public void AddRange(TemplatePurlinCollection Col)

		#region public int IndexOf(TemplatePurlin obj)
		public int IndexOf(TemplatePurlin obj)
		{
			return List.IndexOf(obj);
		} // IndexOf()
		#endregion public int IndexOf(TemplatePurlin obj)

		#region public void Remove(TemplatePurlin obj)
		public void Remove(TemplatePurlin obj)
		{
			List.Remove(obj);
		} // Remove()
		#endregion public void Remove(TemplatePurlin obj)

		#region public TemplatePurlin this[int i]
		/// <summary>
		/// The getter casts each stored item to TemplatePurlin.
		/// </summary>
		public TemplatePurlin this[int i]
		{
			get
			{
				return (TemplatePurlin)List[i];
			}
			set
			{
				List[i] = value;
			}
		} // this[]
		#endregion public TemplatePurlin this[int i]
	}
	#endregion TemplatePurlinCollection
}
