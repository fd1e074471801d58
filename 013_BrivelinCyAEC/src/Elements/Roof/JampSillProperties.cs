/*
 * Holds the one stored setting of a roof crease's jamb or sill line, the horizontal jamb-to-wall
 * distance, and converts between the crease's own height and derived heights: parapet wall, eaves
 * underside, eaves at the cladding, and jamb or sill sheet at the cladding or rafter side. Each
 * Get method reads Height, Pitch, thicknesses, Overhang, Rafter or ParentRoof from the crease
 * assigned through ParentCrease, and the matching Set method applies the inverse formula to give
 * back a crease height. ParentCrease has to be assigned before any of these methods is used. It is
 * not copied, cloned or serialized, so only the distance passes through CopyValuesFrom, Clone,
 * GetObjectData and the defaults store.
 */
using System;
using System.Runtime.Serialization;
using System.Diagnostics;
using System.Windows.Forms;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Util = Brivelin.CyMath.Util;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Properties of a Jamb- / Sill-Line of an AECRoofElement
	/// </summary>
	[Serializable]
	public class JampSillProperties : CyDialogData, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Source of every height, pitch and thickness used below; no constructor sets it, so the
		/// owner assigns it through ParentCrease.
		/// </summary>
		private RoofCrease	   parentCrease;
		/// <summary>
		/// Horizontal distance used as the x position of the vertical line in the parapet
		/// calculations; a new instance starts at 0.4.
		/// </summary>
		private	double			jambWallDistance				=	0.4;

		#region		Konstruktoren
		

		public JampSillProperties()
			: base()
		{
		}

		public JampSillProperties(JampSillProperties source)
			: base()
		{
			// A null source or one of another type makes CopyValuesFrom throw; the new object
			// still has no parent crease.
			this.CopyValuesFrom(source);
		}

		protected JampSillProperties(
			SerializationInfo info,
			StreamingContext context
			)
			: base(
			info,
			context
			)
		{
			// Reads back the key written by GetObjectData after the base constructor has restored
			// the base's values; parentCrease stays null.
			this.jambWallDistance			=(double)info.GetValue(A.PP.L(54191	 /*"mJambWallDistance"*/), typeof(double));
		}

		#endregion
		#region		Öffentliche Methoden von CyDialogData

		public override void CopyValuesFrom(CyDialogData source)
		{
			JampSillProperties vSource	=	source as JampSillProperties;
			if(vSource == null)
				throw new BaseArgumentNullException( A.PP.L(53976	/*"source"*/) );

			// Only the distance is taken over; this object's parent crease is kept.
			this.jambWallDistance				=	vSource.JambWallDistance;
		}

		public override void CopyValuesTo(CyDialogData destination)
		{
			JampSillProperties vDestination	=	destination as JampSillProperties;
			// Both a null destination and one of another type throw here, so vDestination is set
			// when the assignment below runs.
			if(destination == null || !(destination is JampSillProperties))
				throw new BaseArgumentNullException( A.PP.L(53999	/*"destination"*/) );

			vDestination.JambWallDistance				=	this.jambWallDistance;
		}

		public override void GetObjectData( System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
		{
			// the base's keys, which the deserialization constructor reads through base(info, context)
			base.GetObjectData(info, context);
			info.AddValue(A.PP.L(54191	 /*"mJambWallDistance"*/), this.jambWallDistance);
		}

		//---------------------------------------------------------------------
		public override object Clone()
		{
			// The clone carries the distance only; its parentCrease is null.
			return ( new JampSillProperties(
				this) );
		}

		#endregion
		#region Public Members of ICyDialogDefaultsProvider...

		public bool ReadDefaults(
			CyDialogDefaultsEventArgs eventArgs
			)
		{
			bool		vOK				=	true;
			
			CyConfigCategory	vCatRoot			=	eventArgs.ConfigCategory;
			if(vCatRoot != null)
			{
				// Option
				CyConfigOption		vCfgOption		=	vCatRoot.Options[A.PP.L(54191	 /*"mJambWallDistance"*/)];
				// A missing option leaves the distance unchanged and reports false, while an
				// option whose value is null sets it to 0.1; the cast unboxes, so a stored value
				// must be a boxed double.
				if(vCfgOption == null)
					vOK								=	false;
				else
					jambWallDistance	=	(vCfgOption.Value != null) ? (double)vCfgOption.Value : 0.1;
			}
			else
			{
				// Without a category nothing changes and false is returned.
				vOK		=	false;
			}

			return vOK;
		}

		public bool WriteDefaults(
			CyDialogDefaultsEventArgs eventArgs
			)
		{
			bool		vOK				=	true;

			CyConfigCategory	vCatRoot			=	eventArgs.ConfigCategory;
			if(vCatRoot != null)
			{
				// Option
				CyConfigOption				vCfgOption			=	vCatRoot.Options[A.PP.L(54191	 /*"mJambWallDistance"*/), true];
				if(vCfgOption != null && vCfgOption.Value != null)
				{
					vCfgOption.Value	=	this.jambWallDistance;
				}

				// The method's result is whatever PersistChanges returns.
				vOK				=	vCatRoot.Configuration.PersistChanges();
			}
			else
			{
				vOK				=	false;
			}

			return vOK;
		}

		#endregion Public Members of ICyDialogDefaultsProvider...
		#region Öffentliche Methoden

		/// <summary>
		/// Rückgabe der Höhe des Attika-Mauerwerks
		/// </summary>
		public double GetParapetWallHeight()
		{
			try
			{
				double vAbstand					=	this.jambWallDistance;
				double vDickeBelag				=	this.parentCrease.ConstructionThickness;
				double vSparrenWinkel			=	this.parentCrease.Pitch;
				// A vertical line at x = distance is intersected with a line that starts at (0,
				// h0) and runs along the roof pitch, so the meeting point lies at y = h0 +
				// distance * tan(pitch).
				Line2 vLine2D		=	new Line2(
					vAbstand,	0, 
					vAbstand,	1
					);
				// h0 is the crease height minus the construction thickness taken vertically, that
				// is thickness / cos(pitch).
				double				vProjektationHOhne	=	this.parentCrease.Height - vDickeBelag / Util.Cos(vSparrenWinkel);
				Line2 vLine2D2		=	new Line2(
					0,					vProjektationHOhne, 
					Util.Cos(vSparrenWinkel),	vProjektationHOhne + Util.Sin(vSparrenWinkel)
					);
				// Example: Height 3.0, thickness 0.2, distance 0.4, pitch with cosine 0.8 and sine
				// 0.6 give h0 = 3.0 - 0.25 = 2.75 and a result of 2.75 + 0.4 * 0.75 = 3.05.
				Intersection2.LineIntersectionResult	vInt	=	Intersection2.IntersectionTwoLines(vLine2D, vLine2D2);
				// Without a hit the method returns 0, after Debug.Fail in debug builds; an
				// exception, such as one from a null parent crease, gives -1 instead.
				if (!vInt.Hit)
				{
					Debug.Fail (A.PP.L(53840	/*"Sparrenschnitt: IntersectionTwoLines hit=false"*/));
					return 0;
				}
				return	vInt.IntersectionPoint.y;
			}
			catch
			{
				return -1;
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Setze die Höhe des Attika-Mauerwerks
		/// </summary>
		public double SetParapetWallHeight(double hk)
		{
			try
			{
				double vAbstand					=	this.jambWallDistance;
				double vDickeBelag				=	this.parentCrease.ConstructionThickness;
				double vSparrenWinkel			=	this.parentCrease.Pitch;

				Line2 vLine2D1		=	new Line2(
					0, 0, 
					0, 1
					);
				// Inverse of GetParapetWallHeight: a line of the roof pitch through (distance, hk)
				// is followed back to x = 0, which gives hk - distance * tan(pitch), and the
				// vertical thickness is added again. With the numbers above, hk 3.05 gives 2.75 +
				// 0.25 = 3.0; any exception returns 0.
				Line2 vLine2D2		=	new Line2(
					vAbstand,					hk, 
					vAbstand + Util.Cos(vSparrenWinkel), hk + Util.Sin(vSparrenWinkel)
					);

				Intersection2.LineIntersectionResult	vInt	=	Intersection2.IntersectionTwoLines(vLine2D1, vLine2D2);

				return vInt.IntersectionPoint.y + vDickeBelag / Util.Cos(vSparrenWinkel);
			}
			catch
			{
				return 0;
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Rückgabe der Unterkante der Traufe
		/// </summary>
		public double GetEavesHeight()
		{
			try
			{
				double				vHoehe			=	this.parentCrease.Height;
				double				vUeberstand		=	this.parentCrease.Overhang;
				double				vSparrenWinkel	=	this.parentCrease.Pitch;

				// The eaves underside lies overhang * tan(pitch) below the crease height: Height
				// 3.0, Overhang 0.5 and tan 0.75 give 2.625.
				return vHoehe - vUeberstand * Math.Tan(vSparrenWinkel);
			}
			catch
			{
				return this.parentCrease.Height;
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Rückgabe der deckenben Unterkante der Traufe (Unterkante der Traufenplatte)
		/// </summary>
		public double GetEavesHeightTopCladding()
		{
			try
			{
				double	vHoehe				=	this.GetEavesHeight();
				double	vBelagVonSparren	=	0.0;

				AECRoofElement	vRoof		=	this.parentCrease.ParentRoof;
				if(vRoof != null)
				{
					// The roof's cladding thickness is turned into a vertical measure by dividing
					// by cos(pitch): 0.04 / 0.8 = 0.05, so the example above gives 2.675. Without
					// a parent roof the plain eaves height is returned.
					vBelagVonSparren		=	vRoof.RoofProps.CladdingProps.CladdingThickness / Math.Cos(this.parentCrease.Pitch);
				}
				else
				{
					return this.GetEavesHeight();
				}

				return (vHoehe + vBelagVonSparren);
			}
			catch
			{
				return this.GetEavesHeight();
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Eintragen der Höhenangaben der Traufe
		/// </summary>
		/// <param name="eavesHeight"></param>
		public double SetEavesHeight(double eavesHeight)
		{
			double vSparrenWinkel		=	this.parentCrease.Pitch;

			// Near a vertical pitch the cosine approaches zero and tan grows without bound, so at
			// 0.0002 or below the input is returned unchanged. Otherwise this reverses
			// GetEavesHeight: 2.625 + 0.5 * 0.75 = 3.0. There is no catch, so a null parent crease
			// throws to the caller.
			if(Util.Cos(vSparrenWinkel) > 0.0002)
			{
				return (eavesHeight + 
					(this.parentCrease.Overhang * Util.Tan(vSparrenWinkel)));
			}
			else
			{
				return eavesHeight;
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Eintragen der Höhenangaben der Traufe
		/// </summary>
		public double SetEavesHeightTopCladding(double eavesHeight)
		{
			// Reverses GetEavesHeightTopCladding: 2.675 becomes 3.05 through SetEavesHeight, and
			// removing the vertical cladding of 0.05 gives 3.0.
			double	vEavesHeight		=	this.SetEavesHeight(eavesHeight);
			double	vBelagVonSparren	=	0.0;

			AECRoofElement	vRoof		=	this.parentCrease.ParentRoof;
			if(vRoof != null)
			{
				vBelagVonSparren		=	vRoof.RoofProps.CladdingProps.CladdingThickness / Math.Cos(this.parentCrease.Pitch);
			}
			else
			{
				return vEavesHeight;
			}

			return (vEavesHeight - vBelagVonSparren);
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Rückgabe der Höhe der Jamb- / Sill- Bleches
		/// </summary>
		public double GetJambSillHeight ()
		{
			try
			{
				double	vSparrenWinkel	=	this.parentCrease.Pitch;
				// The crease's own cladding thickness is the fallback; a parent roof's cladding
				// settings take precedence.
				double	vBelagVonSparren		=	this.parentCrease.RoofCladdingThickness;

				AECRoofElement	vRoof		=	this.parentCrease.ParentRoof;
				if(vRoof != null)
				{
					vBelagVonSparren		=	vRoof.RoofProps.CladdingProps.CladdingThickness;
				}

				// Example: Height 3.0, cladding 0.04 and cosine 0.8 give 3.05; any exception
				// returns -1.
				return this.parentCrease.Height + vBelagVonSparren / Util.Cos(vSparrenWinkel);
			}
			catch
			{
				return -1;
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Einlesen der Höhe des Jamb- / Sill- Bleches
		/// </summary>
		public double SetJambSillHeight(double jambSillHeight)
		{
			try
			{
				double	vSparrenWinkel	=	this.parentCrease.Pitch;
				double	vBelagVonSparren		=	this.parentCrease.RoofCladdingThickness;

				AECRoofElement	vRoof		=	this.parentCrease.ParentRoof;
				if(vRoof != null)
				{
					vBelagVonSparren		=	vRoof.RoofProps.CladdingProps.CladdingThickness;
				}

				// Uses the same thickness choice as GetJambSillHeight in reverse: 3.05 - 0.05 =
				// 3.0; on an exception the input comes back unchanged.
				return jambSillHeight - vBelagVonSparren / Util.Cos(vSparrenWinkel);
			}
			catch
			{
				return jambSillHeight;
			}
		}

		//---------------------------------------------------------------------
		/// <summary>
		/// Rückgabe der Höhe des Jamb- / Sill- Bleches
		/// </summary>
		public double GetJambSillHeightBE ()
		{
			try
			{
				double	vBEAbstand		=	this.parentCrease.Rafter.Height;
				double	vSparrenWinkel	=	this.parentCrease.Pitch;

				// Subtracts the rafter height taken vertically: 3.0 - 0.2 / 0.8 = 2.75; -1 on any
				// exception.
				return this.parentCrease.Height - vBEAbstand / Util.Cos(vSparrenWinkel);
			}
			catch
			{
				return -1;
			}
		}
		//---------------------------------------------------------------------
		/// <summary>
		/// Einlesen der Höhe des Jamb- / Sill- Bleches
		/// </summary>
		public double SetJambSillHeightBE(double jambSillHeightBE)
		{
			try
			{
				double	vBEAbstand		=	this.parentCrease.Rafter.Height;
				double	vSparrenWinkel	=	this.parentCrease.Pitch;

				// Reverse of GetJambSillHeightBE: 2.75 + 0.25 = 3.0; on an exception the input
				// comes back unchanged.
				return jambSillHeightBE + vBEAbstand / Util.Cos(vSparrenWinkel);
			}
			catch
			{
				return jambSillHeightBE;
			}
		}
		#endregion	Öffentliche Methoden
		#region		Öffentliche Eigenschaften

		/// <summary>
		/// Abstand Ablufthaube zu Mauer
		/// </summary>
		public double JambWallDistance
		{
			set
			{
				jambWallDistance	=	value;
			}
			get
			{
				return jambWallDistance;
			}
		}

		public RoofCrease ParentCrease
		{
			set
			{
				this.parentCrease	=	value;
			}
			get
			{
				return this.parentCrease;
			}
		}
		#endregion	Öffentliche Eigenschaften

	}
}
