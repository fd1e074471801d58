/*
 * Wraps a roof section's data object, held as RoofSectionProperties in the element's properties
 * collection, and keeps its child crease elements in step with that data's crease list. The main
 * constructor builds the section from the given data and the roof shape's default properties,
 * presets purlin plumb distances and collar beams, and then stores the result. SectionProperties
 * reads that data back for every other member. FillSectionData and ChangeSectionShapeStructure
 * copy between this element and an external section, matching creases by position. CopyValuesTo
 * and ConstructSolidGeometry hand each child crease on for area and solid building, and
 * OnReconstructReferences re-links the data to its parent after deserialization or cloning.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using CC = Brivelin.CyCore.Collections;
using GarmeZo;
using BATIRoof = Brivelin.AECPlus.BatiRoof;

namespace Brivelin.AECPlus.Elements.Roof
{
	/// <summary>
	/// This type houses roof section base data and manipulation methods and has the respective element's
	/// properties collection as member which is initialized at object creation time.  
	/// </summary>
	[Serializable]
	public class BaseRoofSection : AECRoofPartialElement
	{
		/// <summary>
		/// Per-instance list of Poly3 entries, created empty with each section.
		/// </summary>
		internal Poly3List tempChimneyList = new Poly3List();
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="props"></param>
		public BaseRoofSection(Document doc, RoofSectionProperties props) : base(doc)
		{
			// Stores the given properties unchanged; none of the crease or collar beam setup of
			// the other constructor runs on this path.
			int result = objectProps.Add( props );
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="roofSecData"></param>
		public BaseRoofSection (Document doc, RoofSection roofSecData)
			: this(doc,roofSecData,null)
		{
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="roofSecData"></param>
		/// <param name="roofProps"></param>
		public BaseRoofSection (Document doc, RoofSection roofSecData, RoofShapeProperties roofProps) : base(doc)
		{
			// Builds the working section data from the given section and passes this element's
			// ObjectGuid to it.
			BATIRoof.Section ss = new Brivelin.AECPlus.BatiRoof.Section( roofSecData,ObjectGuid );
			RoofShapeProperties rsp=null;
			// Explicitly passed roof properties take precedence over the registered base
			// properties.
			if (roofProps!=null)
			{
				rsp=roofProps;
			}
			else
			{
				// Without explicit roof properties the base properties registered for
				// BaseRoofShape supply the defaults; if none exist, only CalcCreases and UpdateCreaseReferences run.
				rsp = (RoofShapeProperties)Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(BaseRoofShape), 0);
			}
			if (rsp != null)
			{
				// These eaves cap, edge and ridge strap values are copied before CalcCreases and
				// UpdateCreaseReferences run.
				ss.EavesCapCrease.CopyValuesFrom(rsp.DefaultSection.EavesCapCrease);
				ss.Edge.CopyValues(rsp.DefaultSection.Edge);
				ss.RidgeStraps.CopyValues(rsp.DefaultSection.RidgeStraps);
			}
			ss.CalcCreases();
			ss.UpdateCreaseReferences();
			if (rsp != null)
			{
				BATIRoof.Crease StandardCrease = null;
				// With no calculated creases the roof shape's default crease serves as the
				// template; otherwise the first crease does.
				if (ss.RoofCreases.Count<1)
					StandardCrease = rsp.DefaultCrease as BATIRoof.Crease;
				else
					StandardCrease = ss.RoofCreases[0] as BATIRoof.Crease;
				if (StandardCrease != null)
				{
					// Plumb distance is the purlin's wood dimension (the variant chosen by true)
					// minus the default kerf depth, e.g. 0.16 - 0.02 = 0.14. It goes to the
					// inferior purlin, the ridge purlin and every template purlin of each crease.
					double plumbDis = (
						StandardCrease.GetWoodDimension(RoofComponentType.ePurlin,true)
						-
						rsp.DefaultKerfDepth
						);
					ss.InferiorPurlin.PlumbDis = plumbDis;
					ss.RidgePurlin.PlumbDis = plumbDis;

					// Once set, makeCB stays true, so only the first crease that qualifies gets a
					// collar beam; every crease after it starts above that one.
					bool makeCB = false;
					for(int i=0;i<ss.RoofCreases.Count;i++)
					{
						BATIRoof.Crease crease = ss.RoofCreases[i] as BATIRoof.Crease;
						if(crease!=null)
						{
							// Only the crease equal to LastCrease gets a ridge type; every other
							// crease gets a rafter type.
							if(crease.Equals(ss.LastCrease))
								crease.RafterRidgeType=eRafterRidgeType.eRidge;
							else
								crease.RafterRidgeType=eRafterRidgeType.eRafter;
							// Tie pieces are cleared on every crease, so a collar beam exists only
							// where this loop adds one.
							crease.TiePieces.Clear();
							if(!makeCB)
							{
								// A collar beam needs CollarBeam in use on the template crease,
								// and then either ties in use with purlins on this crease, or a
								// crease top above the beam's top. Example: Height 2.0 plus
								// SectionHeight 1.5 gives 3.5, which exceeds 2.4 + 0.2 = 2.6, so
								// the beam is made.
								if(StandardCrease.IsComponentUsed(RoofComponentType.CollarBeam))
								{
									if(StandardCrease.IsComponentUsed(RoofComponentType.eTie) && crease.Purlins.Count>0)
									{
										makeCB=true;
									}
									else if(crease.Height+crease.SectionHeight>StandardCrease.CollarBeamHeightBE+StandardCrease.GetWoodDimension(RoofComponentType.CollarBeam,true))
									{
										makeCB=true;
									}
								}
								if(makeCB)
								{
									// The list was just cleared, so the new collar beam is always
									// at index 0.
									crease.TiePieces.Add(new Brivelin.AECPlus.BatiRoof.TiePiece(crease,Brivelin.AECPlus.BatiRoof.eTiePieceType.eCollarBeam));
									crease.TiePieces[0].Create=true;
									crease.TiePieces[0].Width=StandardCrease.GetWoodDimension(RoofComponentType.CollarBeam,false);
									crease.TiePieces[0].Height=StandardCrease.GetWoodDimension(RoofComponentType.CollarBeam,true);
									// The support height lies one beam height below
									// CollarBeamHeightBE, e.g. 2.4 - 0.2 = 2.2.
									crease.TiePieces[0].SupportHeight=StandardCrease.CollarBeamHeightBE-crease.TiePieces[0].Height;
									crease.TiePieces[0].CutProjection=0.003;
									// Maps the template's collar beam position to the tie piece
									// alignment; any other value leaves the alignment as
									// constructed.
									switch(StandardCrease.CollarBeamOpt)
									{
										case eCollarBeamPos.Central:
											crease.TiePieces[0].Alignment=Brivelin.AECPlus.BatiRoof.eTiePieceAlignment.eMiddle;
											break;
										case eCollarBeamPos.eDuplicate:
											crease.TiePieces[0].Alignment=Brivelin.AECPlus.BatiRoof.eTiePieceAlignment.eDoubleSided;
											break;
										case eCollarBeamPos.Left:
											crease.TiePieces[0].Alignment=Brivelin.AECPlus.BatiRoof.eTiePieceAlignment.eLeft;
											break;
										case eCollarBeamPos.Right:
											crease.TiePieces[0].Alignment=Brivelin.AECPlus.BatiRoof.eTiePieceAlignment.eRight;
											break;
									}
									// Without purlins the beam is free. With purlins it sits below
									// purlin 0, unless that purlin's support height differs from
									// CollarBeamHeightBE by more than 0.001. For example, 2.4005
									// against 2.4 stays below, but 2.45 against 2.4 becomes free.
									if(crease.Purlins.Count<1)
									{
										crease.TiePieces[0].Location=Brivelin.AECPlus.BatiRoof.eTiePieceLocation.eFree;
									}
									else
									{
										crease.TiePieces[0].Location=Brivelin.AECPlus.BatiRoof.eTiePieceLocation.eBelow;
										if(Util.Abs(crease.Purlins[0].SuppHeight-StandardCrease.CollarBeamHeightBE)>.001)
										{
											crease.TiePieces[0].Location=Brivelin.AECPlus.BatiRoof.eTiePieceLocation.eFree;
										}
										crease.TiePieces[0].PurlinIndex=0;
									}
								}
							}
						}
						foreach (TemplatePurlin tp in crease.Purlins)
						{
							tp.PlumbDis = plumbDis;
						}
					}
				}
			}
			// Wraps the finished section, keyed to the runtime type, so that SectionProperties
			// finds it in the collection.
			RoofSectionProperties rSecProp = new RoofSectionProperties(GetType(),ss,0);
			int result = objectProps.Add( rSecProp );
		}
		/// <summary>
		/// Copy-Contructor
		/// </summary>
		/// <param name="src"></param>
		public BaseRoofSection(BaseRoofSection src) : base(src)
		{}

		/// <summary>
		/// Serialization/-deserialization constructor
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public BaseRoofSection(SerializationInfo info, StreamingContext context) : base(info,context)
		{}

		#region ISerializable

		/// <summary>
		/// GetObjectData gets invoked during serialization, it stores
		/// data relevant to the serialized instance
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The class adds no fields of its own; the base stores everything, including the
			// properties collection.
			base.GetObjectData( info, context );
		}
		#endregion
		/// <summary>
		/// After deserialization or cloning, points the section data at the parent roof shape (null
		/// if the parent is not a BaseRoofShape) and at this element's guid. Any exception is only
		/// logged.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences ();
				BaseRoofShape roofBo = (Parent as BaseRoofShape);
				BATIRoof.Section ss = SectionProperties.Data;
				ss.ParentObject=roofBo;
				ss.BaseObjectReference=base.ObjectGuid;// weil ssh bei CloneWithChildren der BaseRoofShape mit den CloneSections verbunden wird
			} 
			catch( Exception ex ) 
			{ 
				Logging.Log( this, ex.StackTrace, LoggingType.Debug );
			} 
		}
		#region ICloneable Members

		/// <summary>
		/// Clone gives the copy a fresh guid, while CloneUndo keeps the guid copied from the
		/// source.
		/// </summary>
		public override object  Clone()
		{
			return new BaseRoofSection(this) {objectGuid=Guid.NewGuid()};
		}
		public override object  CloneUndo()
		{
			return new BaseRoofSection(this);
		}
		#endregion


		#region IBObject Members

		/// <summary>
		/// The child takes this document before the base add. A dormer child also gets this
		/// section's data as its parent section.
		/// </summary>
		public override int AddChildElement(Brivelin.CyAEC.Elements.IAECElement childElement, bool undoRedo)
		{
			childElement.Document=Document;
			int result = base.AddChildElement (childElement, undoRedo);
			if(childElement is BaseDormerShape)
			{
				BaseDormerShape dr = childElement as BaseDormerShape;
				if(dr!=null)
				{
					dr.ParentSection = SectionProperties.Data;
				}
			}
			return result;
		}

		/// <summary>
		/// Reference edges shorter than 1e-5 draw nothing. Otherwise a blue selectable marker is
		/// placed at the start point and a blue line is drawn along the edge. Failures are logged
		/// with a localized message.
		/// </summary>
		public void Insert2DRepCreateSectionLine(ViewMan2D viewMan)
		{
			try
			{
				Line3 l3=SectionProperties.Data.ReferenceEdge;
				if(l3.Length<1e-5)
				{
				}
				else
				{
					Brivelin.CyCore.V2D.MarkerProperties mprop=new MarkerProperties();
					mprop.MarkerColor=Color.Blue;
					viewMan.InsertPoint(this, l3.p1, mprop, V2DObjectBehaviorFlags.Selectable |V2DObjectBehaviorFlags.beNotMovableInHistoryContext );
					viewMan.InsertLineSegment(this, l3.p1, l3.p2, new LineProperties(.5f,Color.Blue), V2DObjectBehaviorFlags.beNotMovableInHistoryContext);
				}
			} 
			catch 
			{
				Logging.Log ( null, A.SL.L(210695), LoggingType.Debug );
			}
		}
		/// <summary>
		/// Draws only if a handler of the roof editor plug-in check returns data, and only in top
		/// or section views. Each drawing is followed by an eInsertedRep2D event that carries the
		/// view manager.
		/// </summary>
		public override void Insert2DRep (ViewMan2D viewMan)
		{
			try
			{
				if (viewMan != null)
				{
					AECEventArgs ev = new AECEventArgs(this,eAECEventArgsDescription.eCheckRoofeditorPlugInExist);
					AECEvents.FireOnInsertBaseObject(this,ev);
					if(ev.returnedData!=null)
					{
						if(viewMan is ViewManTopView)
						{
							Insert2DRepCreateSectionLine(viewMan);
							AECEvents.FireOnInsertBaseObject(this,new AECEventArgs(viewMan,eAECEventArgsDescription.eInsertedRep2D));
						}
						if(viewMan is ViewManSection)
						{
							Insert2DRepCreateSectionLine(viewMan);
							AECEvents.FireOnInsertBaseObject(this,new AECEventArgs(viewMan,eAECEventArgsDescription.eInsertedRep2D));
						}
					}
				}
			}
			catch( Exception ex ) 
			{ 
				Logging.Log( this, ex.StackTrace, LoggingType.Debug );
			} 
		}

		/// <summary>
		/// This element contributes no 3D representation; its crease children build the solids.
		/// </summary>
		public override void Insert3DRep (ViewMan3D viewMan)
		{
		}

		#endregion

		/// <summary>
		/// Returns only direct BaseRoofCrease children, since the false argument stops the search
		/// at one level.
		/// </summary>
		public Brivelin.CyCore.Collections.BaseObjectCollList GetCreaseElements ()
		{
			return FindChildren( typeof(BaseRoofCrease), false);
		}
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			// Raise the event by invoking the delegate.
			base.OnBaseObjectNotification (eventArgs);
		}
		#region IModifiable Members
		/// <summary>
		/// Refuses every modification kind.
		/// </summary>
		public override bool IsMutableBy(Modifications modification )
		{
			return false;
		}
		#endregion
		#region IBoundable Members

#endregion
		#region IClonable Members
		/// <summary>
		/// Clones this instance with children/- and grandchildren, irrelevant of any ending types.
		/// </summary>
		/// <param name="types"></param>
		/// <param name="recursive"></param>
		/// <param name="recursiveStop"></param>
		/// <param name="guidsBeOver"></param>
		/// <returns></returns>
		public override AECElement CloneWithChildren (TypeList types, bool recursive, Type recursiveStop,bool guidsBeOver)
		{
			// The base result is cast, so anything that is not a BaseRoofSection comes back as
			// null.
			return base.CloneWithChildren (types, recursive, recursiveStop, guidsBeOver) as BaseRoofSection;
		}
		#endregion

		/// <summary>
		/// Transfers the data from this section to a RoofSection instance.
		/// </summary>
		/// <param name="desSec"></param>
		public void FillSectionData(BATIRoof.Section desSec)
		{
			// Copies the section values, then aligns the target's crease list with the child
			// crease elements by position. Existing entries are overwritten, missing ones are
			// appended via NewCrease, and surplus ones are trimmed. With 3 children and 5 creases,
			// indices 0-2 are overwritten and 3-4 removed; with 4 children and 2 creases, 2 are
			// overwritten and 2 appended.
			SectionProperties.Data.CopyValuesTo(desSec);
			desSec.BaseObjectReference = base.ObjectGuid;// Important!!!
			// The target is left detached from any parent element; SetParents at the end wires
			// only its internal crease links.
			desSec.ParentObject=null;
			BaseObjectCollList creaseL = FindChildren( typeof(BaseRoofCrease), false);
			// With no crease children the target's crease list is kept as copied.
			if(creaseL.Count>0)
			{
				int ndx=0;
				foreach (IBaseObject ibo in creaseL)
				{
					BaseRoofCrease currBRC=(BaseRoofCrease)ibo;
					if(ndx>=desSec.RoofCreases.Count)
					{
						BATIRoof.Crease newCrease = desSec.NewCrease() as BATIRoof.Crease;
						newCrease.CopyValuesFrom(currBRC.CreaseProperties.Data);
						
						newCrease.BaseObjectReference = currBRC.ObjectGuid;
						desSec.RoofCreases.Add(newCrease);
					}
					else
					{
						BATIRoof.Crease reassignCrease = desSec.RoofCreases[ndx] as BATIRoof.Crease;
						reassignCrease.CopyValuesFrom(currBRC.CreaseProperties.Data);
						reassignCrease.BaseObjectReference = currBRC.ObjectGuid;
					}
					ndx++;
				}
				if(desSec.RoofCreases.Count>creaseL.Count)
				{
					int beginRemovingIndex=creaseL.Count;
					int lateAmount=desSec.RoofCreases.Count-creaseL.Count;
					desSec.RoofCreases.RemoveRange(beginRemovingIndex,lateAmount);
				}
			}
			desSec.SetParents();
		}
		/// <summary>
		/// Replaces the caller's reference with a new section built on this section's reference
		/// edge, then fills it.
		/// </summary>
		public void CreateAndFillSectionData(ref BATIRoof.Section desSec)
		{
			Line3 l3=SectionProperties.Data.ReferenceEdge;
			desSec = new BATIRoof.Section( l3,false );
			FillSectionData(desSec);
		}
		/// <summary>
		/// The double roof crease shares the same properties object as its crease and is nested
		/// under that crease, not under the section.
		/// </summary>
		internal void AddCreaseElement ( BATIRoof.Crease creaseData)
		{
			RoofCreaseProperties rcp = new RoofCreaseProperties(typeof(BaseRoofCrease), creaseData ,0);
			BaseRoofCrease brc = new BaseRoofCrease(Document, rcp );
			int result=AddChildElement (brc,false);
			if (creaseData.WithDoubleRoof)
			{
				BaseDoubleRoofCrease bdrc = new BaseDoubleRoofCrease(Document, rcp);
				int rs=brc.AddChildElement( bdrc, false);
			}
		}
		/// <summary>
		/// Works in the opposite direction to FillSectionData. Matching creases are updated
		/// pairwise by index, extra data creases get new elements, and surplus elements from index
		/// sectionData.RoofCreases.Count onward are removed. Both sections are then re-initialised
		/// and the jamb, ridge, edge and eaves settings are copied in. Returns false only when an
		/// exception was logged.
		/// </summary>
		public bool ChangeSectionShapeStructure(BATIRoof.Section sectionData)
		{
			try
			{
				BaseObjectCollList creaseL =FindChildren( typeof(BaseRoofCrease), false);
				int cnt=Util.Min(sectionData.RoofCreases.Count, creaseL.Count);
				for(int i=0;i<cnt;i++)
				{
					bool isOk=(creaseL[i] as BaseRoofCrease).ChangeCreaseStructure(sectionData.RoofCreases[i] as BATIRoof.Crease);
				}
				if(sectionData.RoofCreases.Count>creaseL.Count)
				{
					for(int i=creaseL.Count;i<sectionData.RoofCreases.Count;i++)
					{
						BATIRoof.Crease Crease=sectionData.RoofCreases[i] as BATIRoof.Crease;
						AddCreaseElement(Crease);
					}
				}
				else
					if(sectionData.RoofCreases.Count<creaseL.Count)
				{
					for (int i=sectionData.RoofCreases.Count;i<creaseL.Count;i++)
					{
						BaseRoofCrease Crease=creaseL[i] as BaseRoofCrease;
						RemoveChildElement(Crease,false);
						
					}
				}
				sectionData.Init();
				BATIRoof.Section ss=SectionProperties.Data;
				ss.Init();
				ss.JampPurlProps.CopyValuesFrom(sectionData.JampPurlProps);
				ss.JampSillProps.CopyValuesFrom(sectionData.JampSillProps);
				ss.RidgePurlin.CopyValuesFrom(sectionData.RidgePurlin);
				ss.RidgeStraps.CopyValues(sectionData.RidgeStraps);
				ss.Edge.CopyValues(sectionData.Edge);
				ss.EavesCapCrease.CopyValuesFrom(sectionData.EavesCapCrease);
				return true;
			}
			catch( Exception ex ) 
			{ 
				Logging.Log( this, ex.StackTrace, LoggingType.Debug );
				return false;
			} 
		}

		/// <summary>
		/// Builds one GarmeZo crease per child crease element, in child order. It links the crease
		/// data and the GarmeZo crease in both directions, sets this section as the crease data's
		/// parent section, creates the roof area, and repoints existing surfaces before adding the
		/// crease to des.
		/// </summary>
		public void CopyValuesTo(GarmeZoSection des)
		{
			BATIRoof.Section ss = SectionProperties.Data;
			ss.BaseObjectReference = base.ObjectGuid;
			GarmeZoCreaseBase c1Crease=null;
			foreach (IBaseObject ibo in FindChildren( typeof(BaseRoofCrease), false))
			{
				BaseRoofCrease brc = (BaseRoofCrease)ibo;
				BATIRoof.Crease crease = brc.CreaseProperties.Data;
				crease.BaseObjectReference=brc.ObjectGuid;
				c1Crease = (GarmeZoCreaseBase) crease.CreateGarmeZoCrease(des);
				crease.CreaseReference = c1Crease;
				crease.ParentSection = ss;
				c1Crease.CreaseDataReference = crease;
				// A FixWidth above 1e-3 marks the GarmeZo crease as manual; 0.0005 stays
				// automatic, 0.002 does not.
				if(crease.FixWidth>1e-3)
				{
					c1Crease.IsManuel=true;
				}
				brc.CreateRoofArea(c1Crease);
				BaseObjectCollList l=brc.FindChildren(typeof(BaseRoofSurface),false);
				if(l.Count>0)
				{
					foreach (BaseRoofSurface item in l)
					{
						if(item.RoofSurface!=null)item.RoofSurface.Crease=c1Crease;
					}
				}
				des.AddCrease(c1Crease);
			}
		}
		/// <summary>
		/// Null whenever the parent is absent or not a BaseRoofShape.
		/// </summary>
		public BaseRoofShape ParentRoofShape
		{
			get
			{
				try
				{
					return Parent as BaseRoofShape;
				}
				catch
				{
					return null;
				}
			}
		}
		/// <summary>
		/// Clears this element's own solids, then rebuilds each crease and its double roof crease.
		/// Each crease advances the parent roof shape's progress dialog by one, if there is one.
		/// </summary>
		public override void ConstructSolidGeometry()	
		{
			try 
			{
				ClearSolidGeometry();
				foreach (BaseRoofCrease brc in FindChildren( typeof(BaseRoofCrease), false))
				{
					brc.ConstructSolidGeometry();
					BaseDoubleRoofCrease bC=brc.DoubleRoofCrease;
					if(bC!=null)bC.ConstructSolidGeometry();
					BaseRoofShape brs=ParentRoofShape;
					if(brs!=null)
					{
						if(brs.ProgressDialog!=null)
						{
							brs.ProgressDialog.OverallValue++;
						}
					}
				}
			} 
			catch( Exception ex ) 
			{ 
				Logging.Log( this, ex.StackTrace, LoggingType.Debug );
			} 
		}
		/// <summary>
		/// Exposes AddReferenceTo to callers outside the class hierarchy.
		/// </summary>
		public void PublicAddReferenceTo (AECElement ele)
		{
			AddReferenceTo(ele);
		}
		/// <summary>
		/// Provides access to the roof section's member holding its base data.
		/// </summary>
		public RoofSectionProperties SectionProperties
		{
			// Looked up in the collection by type on every access; null if no
			// RoofSectionProperties entry exists.
			get
			{
				return objectProps.GetTypedObject(typeof(RoofSectionProperties)) as RoofSectionProperties;
			}
		}
        /// <summary>
        /// Resolves the opposite section's element through its BaseObjectReference, searching the
        /// enclosing dormer first and the roof shape otherwise. Returns null when no opposite
        /// section is set. A miss inside a roof shape raises a localized exception, which is logged
        /// and also yields null.
        /// </summary>
        public BaseRoofSection OpposideSection   
        {
            get
            {
                try
                {
                    BATIRoof.Section oppSec = SectionProperties.Data.OppositeSection as BATIRoof.Section;
                    if(oppSec!=null)
                    {
                        BaseRoofSection result = null;
                        BaseDormerShape dormShape = FindParent(typeof(BaseDormerShape)) as BaseDormerShape;
                        if(dormShape!=null )
                        {
                            result =dormShape.FindRoofSection(oppSec.BaseObjectReference);
                        }
                        else
                        {
                            BaseRoofShape roofShape = FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                            if(roofShape!=null )
                            {
                                result =roofShape.FindRoofSection(oppSec.BaseObjectReference);
                            }
                            if(result==null)
                            {
                                throw new Exception(
                                    A.SL.L(210784)
                                    );
                            }
                        }
                        return result;
                    }
                    else
                    {
                        return null;
                    }
                }
                catch( Exception ex ) 
                { 
                    Logging.Log( this, ex.StackTrace, LoggingType.Debug );
                    return null;
                } 
            }
        }
    }
}
