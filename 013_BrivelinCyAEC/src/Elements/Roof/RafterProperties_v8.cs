/*
 * Defines the rafter cut-type enumeration and the dimension and cut settings of roof rafters:
 * width, height, angle, head distance, two cut types with their angles and a maximum distance,
 * plus an untyped Tag. The nine settings move through CopyValuesFrom, CopyValuesTo and Clone,
 * through GetObjectData and the protected deserialization constructor, and through ReadDefaults
 * and WriteDefaults, which keep them as options in a sub-category of the category handed in. Tag
 * is handled only by CopyValuesFrom and Clone, which pass on the same object reference;
 * serialization, CopyValuesTo and the defaults store leave it out. The defaults store keeps cut
 * types as integers, so their numeric values have to stay fixed.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;


namespace Brivelin.CyAEC.Elements.Roof
{
	#region  Enumeration eRafterCutType
	//
	//			<enum  name="eRafterCutType">
	//				  <member  name="eNoCut" value="0"/>
	//				  <member  name="eVertical" value="1"/>
	//				  <member  name="eHorizontal" value="2"/>
	//				  <member  name="ePointedBoth" value="3"/>
	//				  <member  name="ePointedUp" value="4"/>
	//				  <member  name="ePointedDown" value="5"/>
	//				  <member  name="eRombusBoth" value="6"/>
	//				  <member  name="eRombusVariableBig" value="7"/>
	//				  <member  name="eRombusVariableMedium" value="8"/>
	//				  <member  name="eRombusVariableSmall" value="9"/>
	//				  <member  name="eOldLayoutComType1" value="10"/>
	//				  <member  name="eOldLayoutComType2" value="11"/>
	//				  <member  name="eOldLayoutComType3" value="12"/>
	//				  <member  name="eOldLayoutComType4" value="13"/>
	//				  <member  name="eOldLayoutComType5" value="14"/>
	//			</enum>
	//
	public enum eRafterCutType
	{
		/// <summary>
		/// Explicit values keep stored integers stable when members are added; eNothing is an alias
		/// of eNoCut, so HasCuts treats it as no cut.
		/// </summary>
		eNoCut				=	0,
		eVertical			=	1,
		eHorizontal			=	2,
		ePointedBoth		=	3,
		ePointedUp			=	4,
		ePointedDown		=	5,
		eRombusBoth			=	6,
		eRombusVariableBig	=	7,
		eRombusVariableMedium =	8,
		eRombusVariableSmall =	9,
		eOldLayoutComType1 =	10,
		eOldLayoutComType2 =	11,
		eOldLayoutComType3 =	12,
		eOldLayoutComType4 = 13,
		eOldLayoutComType5 = 14,
		eNothing = eNoCut,
		// name of another version (006's Crease: the cut at the user's cut angle)
		eNormalToCrease = 15,
		// names of another version (006's timber structure)
		DoubleRoofCut = 16,
		Crease = 17
	}
	#endregion  Enumeration eRafterCutType
	//---------------------------------------------------------------------

	[Serializable]
	public class RafterProperties : CyDialogData, ICyDialogDefaultsProvider, ICyDialogPageProvider, ICloneable, ISerializable
	{
		/// <summary>
		/// Arbitrary attached object: CopyValuesFrom and Clone share the reference, CopyValuesTo
		/// leaves the destination's own value, and it is null after deserialization.
		/// </summary>
		private object				mTag;
		/// <summary>
		/// Each initializer here is also the fallback ReadDefaults uses for a missing option, so a
		/// missing option restores the value of a new instance.
		/// </summary>
		private	double				width			=	0.08;
		private	double				height			=	0.2;
		private	double				angle;
		private	double				headDistance	=	0.1;
		private eRafterCutType		cutType1		=	eRafterCutType.eVertical;
		private	double				cutAngle1;
		private eRafterCutType		cutType2		=	eRafterCutType.eHorizontal;
		private	double				cutAngle2;
		/// <summary>
		/// Not a parameter of the eight-argument constructor, which therefore leaves it at 0.75.
		/// </summary>
		private	double				maxDistance		=	0.75;

		//*********************************************************************
		// Konstruktoren
		//*********************************************************************
		public RafterProperties()
			: base()
		{
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="width"></param>
		/// <param name="height"></param>
		/// <param name="cutType1"></param>
		/// <param name="cutAngle1"></param>
		/// <param name="cutType2"></param>
		/// <param name="cutAngle2"></param>
		/// <param name="angle"></param>
		/// <param name="headDistance"></param>
		public RafterProperties(
			double				width,
			double				height,
			eRafterCutType		cutType1,
			double				cutAngle1,
			eRafterCutType		cutType2,
			double				cutAngle2,
			double				angle,
			double				headDistance
			) : base()
		{
			// Sets eight of the nine settings; maxDistance keeps 0.75 and the tag stays null.
			this.width				=	width;
			this.height				=	height;
			this.cutType1			=	cutType1;
			this.cutAngle1			=	cutAngle1;
			this.cutType2			=	cutType2;
			this.cutAngle2			=	cutAngle2;
			this.angle				=	angle;
			this.headDistance		=	headDistance;
		}

		public RafterProperties(RafterProperties source)
			: base ()
		{
			// Throws for a null source or one that is not a RafterProperties; the tag reference is
			// taken over as well.
			this.CopyValuesFrom(source);
		}

		protected RafterProperties(
			SerializationInfo info,
			StreamingContext context
			)
			: base(
			info,
			context
			)
		{
			// Every key is required: GetValue throws a SerializationException for a missing name,
			// so a stream without, for example, the maximum distance cannot be loaded. The base
			// constructor has already read the base's keys, and the tag is not restored.
			this.width							=	(double)info.GetValue(	A.PP.L(42840	 /*"mWidth"*/),			typeof(double));
			this.height							=	(double)info.GetValue(	A.PP.L(37630	 /*"mHeight"*/),		typeof(double));
			this.angle							=	(double)info.GetValue(	A.PP.L(54336	/*"mAngle"*/),			typeof(double));
			this.cutType1						=	(eRafterCutType)info.GetValue(A.PP.L(54372	/*"mCutType1"*/),		typeof(eRafterCutType));
			this.cutAngle1						=	(double)info.GetValue(	A.PP.L(54389	/*"mCutAngle1"*/),		typeof(double));
			this.cutType2						=	(eRafterCutType)info.GetValue(A.PP.L(54408	 /*"mCutType2"*/),		typeof(eRafterCutType));
			this.cutAngle2						=	(double)info.GetValue(	A.PP.L(54425	 /*"mCutAngle2"*/),		typeof(double));
			this.headDistance					=	(double)info.GetValue(	A.PP.L(54347	 /*"mHeadDistance"*/),	typeof(double));
			this.maxDistance					=	(double)info.GetValue(	A.PP.L(54444	 /*"mMaxDistance"*/),	typeof(double));
		}
		#region Public Members of CyDialogData...

		public override void CopyValuesFrom(CyDialogData source)
		{
			// A null source throws before the type test, and copying onto itself returns at once.
			if(source == null)
				throw new BaseArgumentNullException(A.PP.L(4575/*source*/));
			// try to check for identity
			if(object.ReferenceEquals(source, this))
				return;


			// An object of another CyDialogData type also throws, with the same exception type as
			// for null.
			RafterProperties vSource	=	source as RafterProperties;
			if(vSource == null)
				throw new BaseArgumentNullException( A.PP.L(53976	/*"source"*/) );

			this.width				=	vSource.Width;
			this.height				=	vSource.Height;
			this.angle				=	vSource.Angle;
			this.headDistance		=	vSource.HeadDistance;
			this.cutType1			=	vSource.CutType1;
			this.cutAngle1			=	vSource.CutAngle1;
			this.cutType2			=	vSource.CutType2;
			this.cutAngle2			=	vSource.CutAngle2;
			this.maxDistance		=	vSource.MaxDistance;
			// The tag is passed on by reference, so both objects then point to the same attached
			// object.
			this.mTag				=	vSource.mTag;
		}

		public override void CopyValuesTo(CyDialogData destination)
		{
			if(destination == null)
				throw new BaseArgumentNullException(A.PP.L(4369/*destination*/));
			// try to check for identity
			if(object.ReferenceEquals(destination, this))
				return;

			RafterProperties	vDestination	=	destination as RafterProperties;
			// Another CyDialogData type throws the null-argument exception, so vDestination is set
			// for the assignments below.
			if(destination == null || !(destination is RafterProperties))
				throw new BaseArgumentNullException( A.PP.L(53999	/*"destination"*/) );

			// Assigned through the destination's setters, which only store the value; the tag is
			// not part of this copy, and the destination keeps its own.
			vDestination.Width				=	this.width;
			vDestination.Height				=	this.height;
			vDestination.Angle				=	this.angle;
			vDestination.HeadDistance		=	this.headDistance;
			vDestination.CutType1			=	this.cutType1;
			vDestination.CutAngle1			=	this.cutAngle1;
			vDestination.CutType2			=	this.cutType2;
			vDestination.cutAngle2			=	this.cutAngle2;
			vDestination.MaxDistance		=	this.maxDistance;
		}
		public override void GetObjectData( System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
		{
			// the base's keys, which the deserialization constructor reads through base(info, context)
			base.GetObjectData(info, context);
			// Nine named values matching the keys the protected constructor reads; the names, not
			// the order, link them. The tag is not written.
			info.AddValue(	A.PP.L(42840	/*"mWidth"*/),					this.width);
			info.AddValue(	A.PP.L(37630	/*"mHeight"*/),				this.height);
			info.AddValue(	A.PP.L(54336	/*"mAngle"*/),					this.angle);
			info.AddValue(	A.PP.L(54347	/*"mHeadDistance"*/),			this.headDistance);
			info.AddValue(	A.PP.L(54372	/*"mCutType1"*/),				this.cutType1);
			info.AddValue(	A.PP.L(54389	/*"mCutAngle1"*/),				this.cutAngle1);
			info.AddValue(	A.PP.L(54408	/*"mCutType2"*/),				this.cutType2);
			info.AddValue(	A.PP.L(54425	/*"mCutAngle2"*/),				this.cutAngle2);
			info.AddValue(	A.PP.L(54444	/*"mMaxDistance"*/),			this.maxDistance);
		}
		#endregion Public Members of CyDialogData...
		//*********************************************************************
		// ICyDialogPageProvider Methoden
		//*********************************************************************
		#region Public Members of ICyDialogPageProvider...

		public bool AddDialogPages(
			CyDialogPageArgs	args
			)
		{
			// Adds no pages; only a null argument gives false.
			if(args == null)
				return false;

			return true;
		}

		#endregion Public Members of ICyDialogPageProvider...
		//*********************************************************************
		// ICyDialogDefaultsProvider Methoden
		//*********************************************************************
		//---------------------------------------------------------------------
		public bool ReadDefaults(
			CyDialogDefaultsEventArgs eventArgs
			)
		{
			CyConfigCategory	vCatRoot		=	eventArgs.ConfigCategory;
			bool		vOK						=	true;
			
			if(vCatRoot != null)
			{
				// Category
				CyConfigCategory	vCatRafter	=	vCatRoot.FindCategory(A.PP.L(54467	/*"RafterProperties"*/));
				// No root category gives false; a root without the rafter sub-category gives true
				// and changes nothing.
				if(vCatRafter != null)
				{
					CyConfigOption		vCfgOption;
					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(42840	 /*"mWidth"*/)];
					// Each absent or null option resets its field to its initial value rather than
					// keeping the current one; each cast unboxes, so a stored double must be a
					// boxed double.
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.width			=	(double)(vCfgOption.Value);
					else
						this.width			=	0.08;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(37630	 /*"mHeight"*/)];
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.height			=	(double)(vCfgOption.Value);
					else
						this.height			=	0.2;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54336	/*"mAngle"*/)];
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.angle			=	(double)(vCfgOption.Value);
					else
						this.angle			=	0.0;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54347	/*"mHeadDistance"*/)];
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.headDistance	=	(double)(vCfgOption.Value);
					else
						this.headDistance	=	0.1;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54372	/*"mCutType1"*/)];
					// WriteDefaults stores cut types as int; a boxed int unboxes to this int-based
					// enum, so the cast reads it back.
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.cutType1		=	(eRafterCutType)(vCfgOption.Value);
					else
						this.cutType1		=	eRafterCutType.eVertical;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54389	/*"mCutAngle1"*/)];
					// Written through the property, whose setter only stores the value, so this
					// matches a field assignment.
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.CutAngle1		=	(double)(vCfgOption.Value);
					else
						this.CutAngle1		=	0.0;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54408	/*"mCutType2"*/)];
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.cutType2		=	(eRafterCutType)(vCfgOption.Value);
					else
						this.cutType2		=	eRafterCutType.eHorizontal;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54425	/*"mCutAngle2"*/)];
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.CutAngle2		=	(double)(vCfgOption.Value);
					else
						this.CutAngle2		=	0.0;

					// Option
					vCfgOption				=	vCatRafter.Options[A.PP.L(54444	/*"mMaxDistance"*/)];
					if((vCfgOption != null) && (vCfgOption.Value != null))
						this.maxDistance	=	(double)(vCfgOption.Value);
					else
						this.maxDistance	=	0.75;

				}
			}
			else
			{
				vOK				=	false;
			}

			return vOK;
		}
		//---------------------------------------------------------------------
		public bool WriteDefaults(
			CyDialogDefaultsEventArgs eventArgs
			)
		{
			bool		vOK						=	true;

			CyConfigCategory	vCatRoot		=	eventArgs.ConfigCategory;
			if(vCatRoot != null)
			{
				string						vStr;
				// Category				
				vStr						=	A.PP.L(54467	 /*"RafterProperties"*/);
				CyConfigCategory	vCatRafter	=	vCatRoot.FindCategory(vStr);
				// The sub-category is created and added on the first write, so later ReadDefaults
				// calls find it.
				if(vCatRafter == null)
				{
					vCatRafter				=	new CyConfigCategory(vStr);
					int vInt				=	vCatRoot.Categories.Add(vCatRafter);
				}

				CyConfigOption		vCfgOption;
				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(42840	/*"mWidth"*/), true];
				// Each option is assigned only when the indexer returns one; the result reports
				// only whether a root category was given.
				if(vCfgOption != null)
					vCfgOption.Value		=	this.width;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(37630	/*"mHeight"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	this.height;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54336	/*"mAngle"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	this.angle;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54347	/*"mHeadDistance"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	this.headDistance;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54372	/*"mCutType1"*/), true];
				// Stored as int to match the unboxing in ReadDefaults.
				if(vCfgOption != null)
					vCfgOption.Value		=	(int)this.cutType1;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54389	 /*"mCutAngle1"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	this.cutAngle1;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54408	 /*"mCutType2"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	(int)this.cutType2;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54425	 /*"mCutAngle2"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	this.cutAngle2;

				// Option
				vCfgOption					=	vCatRafter.Options[A.PP.L(54444	 /*"mMaxDistance"*/), true];
				if(vCfgOption != null)
					vCfgOption.Value		=	this.maxDistance;
			}
			else
			{
				vOK				=	false;
			}

			return vOK;
		}

		#region Public Members of ICloneable...

		public override object Clone()
		{
			// The copy constructor copies the nine settings and the tag reference, so the clone
			// shares any attached object.
			return ( new RafterProperties(
				this) );
		}
		#endregion Public Members of ICloneable...
		//*********************************************************************
		// Öffentliche Eigenschaften
		//*********************************************************************
		//		Eigenschaft	:		Width
		public double Width
		{
			get
			{
				return this.width;
			}
			set
			{
				this.width = value;
			}
		} 

		//		Eigenschaft	:		Height
		public double Height
		{
			get
			{
				return this.height;
			}
			set
			{
				this.height = value;
			}
		} 

		//		Eigenschaft	:		Angle
		public double Angle
		{
			get
			{
				return this.angle;
			}
			set
			{
				this.angle = value;
			}
		}
		//		Eigenschaft	:		HeadDistance
		public double HeadDistance
		{
			get
			{
				return this.headDistance;
			}
			set
			{
				this.headDistance = value;
			}
		}

		//		Eigenschaft	:		CutType1
		public eRafterCutType CutType1
		{
			get
			{
				return this.cutType1;
			}
			set
			{
				this.cutType1 = value;
			}
		}

		//		Eigenschaft	:		CutType2
		public eRafterCutType CutType2
		{
			get
			{
				return this.cutType2;
			}
			set
			{
				this.cutType2 = value;
			}
		}

		//		Eigenschaft	:		CutAngle1
		public double CutAngle1
		{
			get
			{
				return this.cutAngle1;
			}
			set
			{
				this.cutAngle1 = value;
			}
		}

		//		Eigenschaft	:		CutAngle2
		public double CutAngle2
		{
			get
			{
				return this.cutAngle2;
			}
			set
			{
				this.cutAngle2 = value;
			}
		} 

		//		Eigenschaft	:		HasCuts
		public bool HasCuts
		{
			get
			{
				// True when at least one end has a cut, and eNothing counts as no cut because it
				// equals eNoCut. Example: the new-instance values eVertical and eHorizontal give
				// true, eNoCut at both ends gives false.
				return	(this.cutType1 != eRafterCutType.eNoCut) ||
					(this.cutType2 != eRafterCutType.eNoCut)
					;
			}
		}

		//		Eigenschaft	:		MaxDistance
		public double MaxDistance
		{
			get
			{
				return this.maxDistance;
			}
			set
			{
				this.maxDistance = value;
			}
		}

		//		Eigenschaft	:		Tag
		/// <summary>Allows to Attach any object to RafterProperties.<br/>
		/// Honor the semantics of ISerializable for the object you set.
		/// </summary>
		public object Tag
		{
			get { return this.mTag; }
			set { this.mTag = value; }
		} 
	}
}
