/*
 * Stores the dialog settings for a timber replacement on a roof, covering manual edge flags,
 * trimmer joist and packed piece sizes, and lath spacing. The values pass between serialization,
 * configuration defaults (ReadDefaults and WriteDefaults) and dialog copying, all through one list
 * of field names that must stay in step. GetDistanceToBattens takes the parent window's position
 * on its crease and the crease's batten layout, converts the position to a distance along the
 * crease, and picks the nearest batten edge below it.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.AECPlus.BatiRoof;

namespace Brivelin.AECPlus.Elements.Roof
{
	/// <summary>
	/// The parent, when it is a BaseRoofWindow on a Crease, supplies the geometry that the batten
	/// distance methods read.
	/// </summary>
	[Serializable]
	public class TimberReplacementProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		private eReplacementTypes mType;
		private Type              mObjectType;

		private bool              geometricManTop       = false;
		private bool              geometricManLft       = false;
		private bool              geometricManRgt       = false;
		private bool              geometricManBtm       = false;

		/// <summary>
		/// Sizes and distances here are the same literals that ReadDefaults falls back to when a
		/// configuration option is missing.
		/// </summary>
		private double            trimJoistWidth         = 0.08;
		private double            trimJoistHeight        = 0.16;
		private bool              trimJoistRafterHeight  = false;
		private double            trimJoistDistance      = 0.05;

		private double            pakdPieceWidth         = 0.08;
		private double            pakdPieceHeight        = 0.16;
		private bool              pakdPieceRafterHeight  = false;
		private double            pakdPieceDistSides     = 0.05;

		private double            lathDistance           = 0.1;
		private bool			  lathDistVariable       = true;

		#region ctor/dtor

		public TimberReplacementProperties(Type objectType, eReplacementTypes type, int subType) : base(objectType, subType)
		{
			mType = type;
			mObjectType = objectType;
		}

		public TimberReplacementProperties(TimberReplacementProperties source) : base(source)
		{
			CopyValuesFrom(source);
		}

		// Used for deserialization
		protected TimberReplacementProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// The keys must match GetObjectData exactly. Some keys differ from the field names:
			// the pakdPiece fields are stored as pakdDist*, and the trimmer joist flag and
			// distance as trimJoistRafter and trimJoistDist.
			mType = (eReplacementTypes)info.GetValue("mType", typeof(eReplacementTypes));

			geometricManTop      = (bool)info.GetValue("geometricManTop", typeof(bool));
			geometricManLft      = (bool)info.GetValue("geometricManLft", typeof(bool));
			geometricManRgt      = (bool)info.GetValue("geometricManRgt", typeof(bool));
			geometricManBtm      = (bool)info.GetValue("geometricManBtm", typeof(bool));

			trimJoistWidth       = (double)info.GetValue("trimJoistWidth",   typeof(double));
			trimJoistHeight      = (double)info.GetValue("trimJoistHeight",  typeof(double));
			trimJoistRafterHeight= (bool)info.GetValue(  "trimJoistRafter",  typeof(bool));
			trimJoistDistance    = (double)info.GetValue("trimJoistDist",    typeof(double));

			pakdPieceWidth       = (double)info.GetValue("pakdDistWidth",   typeof(double));
			pakdPieceHeight      = (double)info.GetValue("pakdDistHeight",  typeof(double));
			pakdPieceRafterHeight= (bool)info.GetValue(  "pakdDistRafter",  typeof(bool));
			pakdPieceDistSides   = (double)info.GetValue("pakdDistSides",   typeof(double));

			lathDistance         = (double)info.GetValue("lathDistance",    typeof(double));
			lathDistVariable     = (bool)info.GetValue("lathDistVariable", typeof(bool));
		}

		#endregion

		#region operations

		/// <summary>
		/// Writes the same keys the deserialization constructor reads; adding a field means adding
		/// it to both places and to OnCopyValuesTo.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("mType",               mType);
			info.AddValue("geometricManTop",     geometricManTop);
			info.AddValue("geometricManLft",     geometricManLft);
			info.AddValue("geometricManRgt",     geometricManRgt);
			info.AddValue("geometricManBtm",     geometricManBtm);
			info.AddValue("trimJoistWidth",      trimJoistWidth);
			info.AddValue("trimJoistHeight",     trimJoistHeight);
			info.AddValue("trimJoistRafter",     trimJoistRafterHeight);
			info.AddValue("trimJoistDist",       trimJoistDistance);
			info.AddValue("pakdDistWidth",       pakdPieceWidth);
			info.AddValue("pakdDistHeight",      pakdPieceHeight);
			info.AddValue("pakdDistRafter",      pakdPieceRafterHeight);
			info.AddValue("pakdDistSides",       pakdPieceDistSides);
			info.AddValue("lathDistance",        lathDistance);
			info.AddValue("lathDistVariable",    lathDistVariable);
		}

		/// <summary>
		/// Adds no pages itself. It raises the adding and added events with the same arguments so
		/// that listeners can contribute pages, and it always reports success.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(eventArgs);
			this.FireAddedDialogPages(eventArgs);
			return true;
		}

		/// <summary>
		/// Returns false without changing anything when there is no configuration category.
		/// Otherwise every field is overwritten: a stored value is cast to the field's type, and a
		/// missing option or a null value resets the field to its fixed default. A stored value of
		/// a different type makes the cast throw.
		/// </summary>
		public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory == null)
				return false;

			CyConfigOption option;

			// The option names are the same keys used for serialization, so the two storage
			// formats share one naming scheme.
			option = configCategory.Options["geometricManTop"];
			if (option != null && option.Value != null)
				this.geometricManTop = (bool)option.Value;
			else
				this.geometricManTop = false;

			option = configCategory.Options["geometricManLft"];
			if (option != null && option.Value != null)
				this.geometricManLft = (bool)option.Value;
			else
				this.geometricManLft = false;

			option = configCategory.Options["geometricManRgt"];
			if (option != null && option.Value != null)
				this.geometricManRgt = (bool)option.Value;
			else
				this.geometricManRgt = false;

			option = configCategory.Options["geometricManBtm"];
			if (option != null && option.Value != null)
				this.geometricManBtm = (bool)option.Value;
			else
				this.geometricManBtm = false;

			option = configCategory.Options["trimJoistWidth"];
			if (option != null && option.Value != null)
				this.trimJoistWidth= (double)option.Value;
			else
				this.trimJoistWidth = 0.08;

			option = configCategory.Options["trimJoistHeight"];
			if (option != null && option.Value != null)
				this.trimJoistHeight = (double)option.Value;
			else
				this.trimJoistHeight = 0.16;

			option = configCategory.Options["trimJoistRafter"];
			if (option != null && option.Value != null)
				this.trimJoistRafterHeight = (bool)option.Value;
			else
				this.trimJoistRafterHeight = false;

			option = configCategory.Options["trimJoistDist"];
			if (option != null && option.Value != null)
				this.trimJoistDistance = (double)option.Value;
			else
				this.trimJoistDistance = 0.05;

			option = configCategory.Options["pakdDistWidth"];
			if (option != null && option.Value != null)
				this.pakdPieceWidth = (double)option.Value;
			else
				this.pakdPieceWidth = 0.08;

			option = configCategory.Options["pakdDistHeight"];
			if (option != null && option.Value != null)
				this.pakdPieceHeight = (double)option.Value;
			else
				this.pakdPieceHeight = 0.16;

			option = configCategory.Options["pakdDistRafter"];
			if (option != null && option.Value != null)
				this.pakdPieceRafterHeight = (bool)option.Value;
			else
				this.pakdPieceRafterHeight = false;

			option = configCategory.Options["pakdDistSides"];
			if (option != null && option.Value != null)
				this.pakdPieceDistSides = (double)option.Value;
			else
				this.pakdPieceDistSides = 0.05;

			option = configCategory.Options["lathDistance"];
			if (option != null && option.Value != null)
				this.lathDistance = (double)option.Value;
			else
				this.lathDistance = 0.1;

			option = configCategory.Options["lathDistVariable"];
			if (option != null && option.Value != null)
				this.lathDistVariable = (bool)option.Value;
			else
				this.lathDistVariable = false;

			return true;
		}

		/// <summary>
		/// Each value is written under the same name ReadDefaults reads. The lookup is called with
		/// true as its second argument, and null results are skipped. The result is whatever
		/// PersistChanges on the owning configuration returns, so a save failure is reported as
		/// false.
		/// </summary>
		public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory == null)
				return false;

			CyConfigOption option;

			option = configCategory.Options["geometricManTop", true];
			if (option != null)
				option.Value = this.geometricManTop;

			option = configCategory.Options["geometricManLft", true];
			if (option != null)
				option.Value = this.geometricManLft;

			option = configCategory.Options["geometricManRgt", true];
			if (option != null)
				option.Value = this.geometricManRgt;

			option = configCategory.Options["geometricManBtm", true];
			if (option != null)
				option.Value = this.geometricManBtm;

			option = configCategory.Options["trimJoistWidth", true];
			if (option != null)
				option.Value = this.trimJoistWidth;

			option = configCategory.Options["trimJoistHeight", true];
			if (option != null)
				option.Value = this.trimJoistHeight;

			option = configCategory.Options["trimJoistRafter", true];
			if (option != null)
				option.Value = this.trimJoistRafterHeight;

			option = configCategory.Options["trimJoistDist", true];
			if (option != null)
				option.Value = this.trimJoistDistance;

			option = configCategory.Options["pakdDistWidth", true];
			if (option != null)
				option.Value = this.pakdPieceWidth;

			option = configCategory.Options["pakdDistHeight", true];
			if (option != null)
				option.Value = this.pakdPieceHeight;

			option = configCategory.Options["pakdDistRafter", true];
			if (option != null)
				option.Value = this.pakdPieceRafterHeight;

			option = configCategory.Options["pakdDistSides", true];
			if (option != null)
				option.Value = this.pakdPieceDistSides;

			option = configCategory.Options["lathDistance", true];
			if (option != null)
				option.Value = this.lathDistance;

			option = configCategory.Options["lathDistVariable", true];
			if (option != null)
				option.Value = this.lathDistVariable;

			return configCategory.Configuration.PersistChanges();
		}

		/// <summary>
		/// Validates the destination in the same way as the base class. The base values are copied
		/// first, then this class's fields are copied through OnCopyValuesTo with the destination
		/// as the receiving side.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			if (destination == this)
				return;

			TimberReplacementProperties castedDestination = destination as TimberReplacementProperties;
			if (castedDestination == null)
				throw new BaseArgumentException("Type mismatch.", "destination");

			base.CopyValuesTo(destination);
			OnCopyValuesTo(castedDestination, this);
		}

		/// <summary>
		/// Same checks as CopyValuesTo, but this object receives the values. The copy constructor
		/// relies on this method to copy every field, including the type and the object type.
		/// </summary>
		public override void CopyValuesFrom(CyDialogData source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");
			if (source == this)
				return;

			TimberReplacementProperties castedSource = source as TimberReplacementProperties;
			if (castedSource == null)
				throw new BaseArgumentException("Type mismatch.", "source");

			base.CopyValuesFrom(source);
			OnCopyValuesTo(this, castedSource);
		}

		/// <summary>
		/// Copies every field of the second argument into the first. A null on either side is
		/// ignored without an error.
		/// </summary>
		private static void OnCopyValuesTo(TimberReplacementProperties dlgDataL, TimberReplacementProperties dlgDataC)
		{
			if (dlgDataL == null || dlgDataC == null)
				return;

			dlgDataL.mType              = dlgDataC.mType;
			dlgDataL.mObjectType        = dlgDataC.mObjectType;

			dlgDataL.geometricManTop    = dlgDataC.geometricManTop;
			dlgDataL.geometricManLft    = dlgDataC.geometricManLft;
			dlgDataL.geometricManRgt    = dlgDataC.geometricManRgt;
			dlgDataL.geometricManBtm    = dlgDataC.geometricManBtm;

			dlgDataL.trimJoistWidth        = dlgDataC.trimJoistWidth;
			dlgDataL.trimJoistHeight       = dlgDataC.trimJoistHeight;
			dlgDataL.trimJoistRafterHeight = dlgDataC.trimJoistRafterHeight;
			dlgDataL.trimJoistDistance     = dlgDataC.trimJoistDistance;

			dlgDataL.pakdPieceWidth        = dlgDataC.pakdPieceWidth;
			dlgDataL.pakdPieceHeight       = dlgDataC.pakdPieceHeight;
			dlgDataL.pakdPieceRafterHeight = dlgDataC.pakdPieceRafterHeight;
			dlgDataL.pakdPieceDistSides    = dlgDataC.pakdPieceDistSides;

			dlgDataL.lathDistance          = dlgDataC.lathDistance;
			dlgDataL.lathDistVariable      = dlgDataC.lathDistVariable;

		}

		/// <summary>
		/// Cloning goes through the copy constructor, so it copies the base values and every field
		/// in OnCopyValuesTo.
		/// </summary>
		public override object Clone()
		{
			return new TimberReplacementProperties(this);
		}

		/// <summary>
		/// Returns true only when the parent is a BaseRoofWindow whose parent crease is a Crease,
		/// which is the same condition GetDistanceToBattens needs to compute a real distance. Any
		/// exception is logged and yields false.
		/// </summary>
		public bool ChangeDistanceToBattens()
		{	
			try
			{				
				BaseRoofWindow window = this.Parent as BaseRoofWindow;
				if (window != null)
				{
					if (window.ParentRoofCrease is Brivelin.AECPlus.BatiRoof.Crease)
					{						
						return true;						
					}
				}
				return false;			
}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return false;
			}   
		}

		/// <summary>
		/// Returns -1 when the parent is not a window on a Crease, or when an exception is caught
		/// and logged, so callers must treat -1 as "no distance".
		/// </summary>
		public double GetDistanceToBattens()
		{
			try 
			{
				BaseRoofWindow window = this.Parent as BaseRoofWindow;
				if (window != null)
				{
					Crease crease = window.ParentRoofCrease as Crease;
					if (crease != null)
					{										
						// The window origin is mapped through the inverse of the crease matrix, so
						// its y becomes a position along the crease.
						Matrix34 m2wCrease = Matrix34.Invert(crease.GetMatrix());

						Vector3 origin = new Vector3(window.Transformation.Matrix.Origin);
						// The crease level is removed from z before mapping, so the height is
						// measured relative to the crease rather than in absolute terms.
						origin.z -= window.ParentRoofCrease.GetLevelZ();
						// Subtracting half the window height moves the reference from the window's
						// centre to one of its edges along the crease.
						double distFromRidge = m2wCrease.MultPoint(origin).y - 0.5 * window.Height;
						double distEaveToSecondBatten = crease.Battens.GetDistanceEavespointToSecendBatten();
						// Shifts the reference to where the batten list starts. Example: with a
						// 0.5 overhang and a pitch cosine of 0.8, the first term is -0.625; with
						// 0.4 to the second batten and a first lathing distance of 0.3, dUp is
						// -0.525, so distFromRidge grows by 0.525.
						double dUp = -crease.Overhang / Util.Cos(crease.Pitch);
						dUp += distEaveToSecondBatten - crease.Battens.FirstLathingDistance;
						distFromRidge -= dUp;
						Poly2List batPoly = new Poly2List();
						// Fills batPoly with one polygon per batten, built with the crease's lath
						// width and height, in the same local coordinates as distFromRidge.
						crease.Battens.CreateLocal(
							crease.Battens.LathWidth, crease.Battens.LathHeight, batPoly);
						return this.GetDistanceToCorrectBatPos(distFromRidge, batPoly); 

					}
				}
				return -1;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return -1;
			}   
		}
		

		#endregion

		#region private helper

		/// <summary>
		/// Walks the battens in list order and reads the x of each polygon's point at index 1, so
		/// every polygon needs at least two points. It returns the smallest gap to a batten lying
		/// before distanceRidge and stops at the first batten whose gap is smaller but which lies
		/// at or beyond it. Example: distanceRidge 1.0 with batten x values 0.3, 0.6 and 1.2 gives
		/// 0.7, then 0.4, then stops at 1.2 and returns 0.4. With no qualifying batten the result
		/// stays 99999.
		/// </summary>
		private double GetDistanceToCorrectBatPos(double distanceRidge, Poly2List  battens)
		{
			double actDist = 99999;
			foreach (Poly2 bat in battens)
			{
				double newDist = distanceRidge - bat[1].x;
				if (newDist < actDist)
				{
                    if (!(bat[1].x < distanceRidge)) 
						break;
					
					actDist = newDist; 
				}
			}
			return actDist;
		}


		#endregion
			
		#region visible properties

		public bool GeometricManuelTop 
		{ 
			get {return geometricManTop;}
			set {geometricManTop = value;}
		}
		public bool GeometricManuelLft
		{ 
			get {return geometricManLft;}
			set {geometricManLft = value;}
		}
		
		public bool GeometricManuelRgt
		{ 
			get {return geometricManRgt;}
			set {geometricManRgt = value;}
		}

		public bool GeometricManuelBtm
		{ 
			get {return geometricManBtm;}
			set {geometricManBtm = value;}
		}

		public double TrimmerJoistWidth
		{ 
			get {return trimJoistWidth;}
			set {trimJoistWidth = value;}
		}

		public double TrimmerJoistHeight
		{ 
			get {return trimJoistHeight;}
			set {trimJoistHeight = value;}
		}

		public bool TrimmerJoistRafterHeight
		{
			get {return trimJoistRafterHeight;}
			set {trimJoistRafterHeight = value;}
		}

		public double TrimmerJoistDistance
		{ 
			get {return trimJoistDistance;}
			set {trimJoistDistance = value;}
		}

		public double PackedPieceWidth
		{ 
			get {return pakdPieceWidth;}
			set {pakdPieceWidth = value;}
		}

		public double PackedPieceHeight
		{
			get {return pakdPieceHeight;}
			set {pakdPieceHeight = value;}
		}

		public bool PackedPieceRafterHeight
		{
			get {return pakdPieceRafterHeight;}
			set {pakdPieceRafterHeight = value;}
		}

		public double PackedPieceDistanceSides
		{ 
			get {return pakdPieceDistSides;}
			set {pakdPieceDistSides = value;}
		}
		
		public double LathDistance
		{
			get {return lathDistance;}
			set {lathDistance = value;}
		}

		public bool LathDistanceVariable
		{
			get {return lathDistVariable;}
			set {lathDistVariable = value;}
		}
		/// <summary>
		/// The replacement type and the object type are set by the main constructor and are carried
		/// over by copies, while serialization stores only the replacement type.
		/// </summary>
		public eReplacementTypes Type
		{
			get {return this.mType;}
			set {this.mType = value;}
		}
		
		public System.Type ObjectType
		{
			get {return mObjectType;}
			set {mObjectType = value;}
		}
		#endregion
	}
}
