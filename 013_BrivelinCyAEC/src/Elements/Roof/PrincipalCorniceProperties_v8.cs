/*
 * Defines the cornice type enumeration and a property set for a roof's principal cornice: type,
 * height, board width, right-angle flag and angle. The five fields move together through one
 * private copy routine behind CopyValuesFrom, CopyValuesTo and Clone, through GetObjectData and
 * the protected deserialization constructor, and through ReadDefaults and WriteDefaults, which
 * keep them as options in a sub-category of the category passed in. Compare checks the same five
 * values, so a new field has to be added to each of these paths to stay in step. The defaults
 * store keeps the type as its integer value, which ties stored defaults to the enum's member
 * order.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo;
using Util = Brivelin.CyMath.Util;


namespace Brivelin.CyAEC.Elements.Roof
{
	#region ePrincipalCorniceType

	/// <summary>
	/// Members without explicit values are numbered from 0 in order (nothing 0, eVertical 1, up to
	/// Typ3 8), and Typ0 is another name for nothing; inserting or reordering members changes how
	/// stored integer defaults read back.
	/// </summary>
	public enum ePrincipalCorniceType
	{
		nothing,
		eVertical,
		eHorizontal,
		eMostRectangular,
		eRafter,
		eJampSill,
		Typ1,
		Typ2,
		Typ3,
		Typ0 = nothing
	}

	#endregion
	//---------------------------------------------------------------------

	[Serializable]
	public class PrincipalCorniceProperties : ICloneable, ISerializable, ICyDialogDefaultsProvider
	{
		#region	private members
		internal	const double	L					=	0.005;
		/// <summary>
		/// Only eVertical, eHorizontal and eMostRectangular make the board count in
		/// GetThicknessBoardInFront.
		/// </summary>
		private ePrincipalCorniceType mTyp;
		private double				mHeight			=	0.16;
		private	double				mBoardWidth		=	0.019;
		/// <summary>
		/// False for a new instance and in ReadDefaults when the option is absent, but true when a
		/// deserialized stream lacks the key.
		/// </summary>
		private	bool				mRightAngled;
		/// <summary>
		/// Also the fallback when deserialization or the defaults store lack an angle.
		/// </summary>
		private	double				mAngle			=	Math.PI / 4;
		#endregion	private members
		#region	Konstruktoren

		public PrincipalCorniceProperties()
		{
		}

		public PrincipalCorniceProperties(PrincipalCorniceProperties	source)
		{
			this.CopyValuesFrom( source );
		}

		protected PrincipalCorniceProperties(
			SerializationInfo info,
			StreamingContext context
			)
		{
			// These three keys must be present: GetValue throws a SerializationException for a
			// missing name, and the object is not built.
			this.mTyp							=	(ePrincipalCorniceType)info.GetValue(A.PP.L(53549	/*"mTyp"*/), typeof(ePrincipalCorniceType));
			this.mBoardWidth					=	(double)info.GetValue(A.PP.L(54224	/*"mBoardWidth"*/),	typeof(double));
			this.mHeight						=	(double)info.GetValue(A.PP.L(54245	 /*"mHeight"*/),		typeof(double));

			// Angle and right-angle flag are optional, so streams written without them still load,
			// with π/4 and true in their place.
			try
			{
				this.mAngle						=	(double)info.GetValue(A.PP.L(54258	 /*"mAngle"*/),		typeof(double));
			}
			catch
			{
				this.mAngle						=	Math.PI / 4;
			}

			try
			{
				this.mRightAngled				=	(bool)info.GetValue(A.PP.L(54269	/*"mRightAngled"*/),	typeof(bool));
			}
			catch
			{
				this.mRightAngled				=	true;
			}
		}
		#endregion	Konstruktoren
		#region	private Methoden von PrincipalCorniceProperties
		//---------------------------------------------------------------------

		/// <summary>
		/// Values are copied (synchronized) from one class to an other
		/// </summary>
		/// <param name="AVParamDst"></param>
		/// <param name="AVParamSrc"></param>
		private static void SyncValues(PrincipalCorniceProperties AVParamDst, PrincipalCorniceProperties AVParamSrc)
		{
			// Copies all five stored fields from source to destination; all are value types, so
			// nothing is shared afterwards.
			AVParamDst.mTyp					=	AVParamSrc.mTyp;
			AVParamDst.mHeight				=	AVParamSrc.mHeight;
			AVParamDst.mBoardWidth			=	AVParamSrc.mBoardWidth;
			AVParamDst.mRightAngled			=	AVParamSrc.mRightAngled;
			AVParamDst.mAngle				=	AVParamSrc.mAngle;
		}

		#endregion	private Methoden von PrincipalCorniceProperties
		#region	Öffentliche Methoden

		/// <summary>
		/// Die Werte von übergebenen PrincipalCorniceProperties werden übernommen.
		/// </summary>
		/// <param name="source">Quelle von deren Werte übernommen werden sollen.</param>
		public void CopyValuesFrom(
			PrincipalCorniceProperties source)
		{
			// check for arguments
			if(source == null)
				throw new BaseArgumentNullException(A.PP.L(4575/*source*/));
			// try to check for identity
			if(object.ReferenceEquals(source, this))
				return;

			// A null source throws and copying onto itself returns before reaching this step.
			SyncValues(this, source);
		}

		/// <summary>
		///		Die Werte von der Klasse werden in die übergebene PrincipalCorniceProperties übernommen.
		/// </summary>
		/// <param name="destination">Ziel auf das die Werte von der Klasse übernommen werden sollen.</param>
		public void CopyValuesTo(
			PrincipalCorniceProperties destination)
		{
			// check for arguments
			if(destination == null)
				throw new BaseArgumentNullException(A.PP.L(4369/*destination*/));
			// try to check for identity
			if(object.ReferenceEquals(destination, this))
				return;

			SyncValues(destination, this);
		}

		//---------------------------------------------------------------------

		public double GetThicknessBoardInFront()
		{
			//	mTyp
			switch(this.mTyp)
			{
				// The board counts only for these three types; every other type, including nothing
				// and eRafter, gives 0. Example: board width 0.019 gives 0.019 for eVertical but 0
				// for eJampSill.
				case ePrincipalCorniceType.eHorizontal:
				case ePrincipalCorniceType.eVertical:
				case ePrincipalCorniceType.eMostRectangular:
					return this.mBoardWidth;
				default:
					return 0;
			}
		}

		//---------------------------------------------------------------------

		internal double ThicknessBoardInFront
		{
			// Unlike GetThicknessBoardInFront this reads and writes the board width whatever the
			// type; it is the same field as BoardWidth.
			set
			{
				this.mBoardWidth	=	value;
			}
			get
			{
				return this.mBoardWidth;
			}
		}

		#endregion	Öffentliche Methoden

		//*********************************************************************
		// ISerializable Methoden
		//*********************************************************************
		/// <summary>
		/// Rückgabe der zu serialisierenden Werte
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public void GetObjectData(
			SerializationInfo info,
			StreamingContext context)
		{
			// Writes the five names the protected constructor reads. A renamed key makes streams
			// without it fail for type, board width or height, and fall back to defaults for angle
			// or flag.
			info.AddValue(A.PP.L(53549	/*"mTyp"*/),					(object)this.mTyp);
			info.AddValue(A.PP.L(54224	/*"mBoardWidth"*/),			(object)this.mBoardWidth);
			info.AddValue(A.PP.L(54245	/*"mHeight"*/),				(object)this.mHeight);
			info.AddValue(A.PP.L(54258	/*"mAngle"*/),				(object)this.mAngle);
			info.AddValue(A.PP.L(54269	/*"mRightAngled"*/),		(object)this.mRightAngled);
		}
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
			
			// Without a root category the result is false and nothing changes; a missing
			// sub-category leaves the fields unchanged but still returns true.
			if(vCatRoot != null)
			{
				// Category
				CyConfigCategory	vCategory	=	vCatRoot.FindCategory(A.PP.L(54292	/*"PrincipalCorniceProperties"*/));
				if(vCategory != null)
				{

					CyConfigOption				vConfigOption;
					// Option
					vConfigOption				=	vCategory.Options[A.PP.L(54245	 /*"mHeight"*/)];
					// Each absent or null option resets its field to the class's starting value
					// (0.16, 0.019, π/4, false, nothing) rather than keeping the current value.
					if((vConfigOption != null) && (vConfigOption.Value != null))
						this.mHeight			=	(double)(vConfigOption.Value);
					else
						this.mHeight			=	0.16;

					// Option
					vConfigOption				=	vCategory.Options[A.PP.L(54224	/*"mBoardWidth"*/)];
					if((vConfigOption != null) && (vConfigOption.Value != null))
						this.mBoardWidth		=	(double)(vConfigOption.Value);
					else
						this.mBoardWidth		=	0.019;

					// Option
					vConfigOption				=	vCategory.Options[A.PP.L(54258	 /*"mAngle"*/)];
					if((vConfigOption != null) && (vConfigOption.Value != null))
						this.mAngle				=	(double)(vConfigOption.Value);
					else
						this.mAngle				=	Math.PI / 4;

					// Option
					vConfigOption				=	vCategory.Options[A.PP.L(54269	/*"mRightAngled"*/)];
					if((vConfigOption != null) && (vConfigOption.Value != null))
						this.mRightAngled		=	(bool)(vConfigOption.Value);
					else
						this.mRightAngled		=	false;

					// Option
					vConfigOption				=	vCategory.Options[A.PP.L(54327	 /*"mRCType"*/)];
					// WriteDefaults stores the type as an int; a boxed int unboxes to this
					// int-based enum, so the cast reads it back.
					if((vConfigOption != null) && (vConfigOption.Value != null))
						this.mTyp				=	(ePrincipalCorniceType)(vConfigOption.Value);
					else
						this.mTyp				=	ePrincipalCorniceType.nothing;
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
				vStr						=	A.PP.L(54292	/*"PrincipalCorniceProperties"*/);
				CyConfigCategory	vCategory	=	vCatRoot.FindCategory(vStr);
				// The sub-category is created and added on the first write, so later ReadDefaults
				// calls find it.
				if(vCategory == null)
				{
					vCategory				=	new CyConfigCategory(vStr);
					vCatRoot.Categories.Add(vCategory);
				}

				CyConfigOption				vConfigOption;
				// Option
				vConfigOption				=	vCategory.Options[A.PP.L(54245	 /*"mHeight"*/), true];
				// An option is assigned only when the indexer returns one; the result reports only
				// whether a root category was given.
				if(vConfigOption != null)
					vConfigOption.Value		=	this.mHeight;

				// Option
				vConfigOption				=	vCategory.Options[A.PP.L(54224	/*"mBoardWidth"*/), true];
				if(vConfigOption != null)
					vConfigOption.Value		=	this.mBoardWidth;

				// Option
				vConfigOption				=	vCategory.Options[A.PP.L(54258	/*"mAngle"*/), true];
				if(vConfigOption != null)
					vConfigOption.Value		=	this.mAngle;

				// Option
				vConfigOption				=	vCategory.Options[A.PP.L(54269	/*"mRightAngled"*/), true];
				if(vConfigOption != null)
					vConfigOption.Value		=	this.mRightAngled;

				// Option
				vConfigOption				=	vCategory.Options[A.PP.L(54327	 /*"mRCType"*/), true];
				// Stored as int so that ReadDefaults can unbox it back to the enum.
				if(vConfigOption != null)
					vConfigOption.Value		=	(int)this.mTyp;
			}
			else
			{
				vOK				=	false;
			}

			return vOK;
		}

		//*********************************************************************
		// ICloneable Methoden
		//*********************************************************************
		#region	Members of ICloneable

		/// <summary>
		/// Gibt eine Kopie des aufrufenden Objektes zurück. 
		/// </summary>
		/// <returns>Kopie des aufrufenden Models als Object</returns>
		public object Clone()
		{
			// The copy constructor fills the new object through SyncValues, so the clone holds
			// equal but independent values.
			return ( new PrincipalCorniceProperties(
				this) );
		}
		#endregion	Members of ICloneable.

		//*********************************************************************
		// Öffentliche Eigenschaften
		//*********************************************************************
		public ePrincipalCorniceType Typ
		{
			get
			{
				return this.mTyp;
			}

			set
			{
				this.mTyp = value;
			}
		}
		//---------------------------------------------------------------------
		public double Height
		{
			get
			{
				return this.mHeight;
			}
			set
			{
				this.mHeight = value;
			}
		}
		//---------------------------------------------------------------------
		public double BoardWidth
		{
			get
			{
				return this.mBoardWidth;
			}
			set
			{
				this.mBoardWidth	=	value;
			}
		}
		//---------------------------------------------------------------------
		public bool RightAngled
		{
			get
			{
				return this.mRightAngled;
			}
			set
			{
				this.mRightAngled	=	value;
			}
		}
		//---------------------------------------------------------------------
		public double Angle
		{
			get
			{
				return this.mAngle;
			}
			set
			{
				this.mAngle	=	value;
			}
		}
		#region	Methods of Compare
		public bool Compare(
			PrincipalCorniceProperties test)
		{
			// Type and flag must match exactly, while the three doubles are compared with
			// Util.NearEqual; the first difference returns false. A null test throws a
			// NullReferenceException at the first field access.
			if ( this.mTyp != test.mTyp )
			{
				return false;
			}

			if ( this.mRightAngled != test.mRightAngled )
			{
				return false;
			}

			if ( !Util.NearEqual(this.mBoardWidth, test.mBoardWidth) )
			{
				return false;
			}

			if ( !Util.NearEqual(this.mHeight, test.mHeight) )
			{
				return false;
			}
			
			if ( !Util.NearEqual(this.mAngle, test.mAngle) )
			{
				return false;
			}

			return true;

		}	// function Compare 
		#endregion	Methods of Compare
	}
}
