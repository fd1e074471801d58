namespace Brivelin.CyAEC.Elements.Roof
{
	#region eRoofMaterial
	/// <summary>
	/// Enum determine the Roof Material
	/// </summary>
	public enum RoofMaterial
	{
		/// <summary> CentrePurlin </summary>
		CentrePurlin,	
		/// <summary> Cladding </summary>
		Cladding,										
		/// <summary> InternalCladding </summary>
		InternalCladding,					
		/// <summary> RainGutter </summary>
		RainGutter,								
		/// <summary> InfPurlin </summary>
		InfPurlin,								
		/// <summary> PrincipalCornice </summary>
		PrincipalCornice,	
		/// <summary> ValleyBoard </summary>
		ValleyBoard,								
		/// <summary> Rafter </summary>
		Rafter,									
		/// <summary> RidgePurlin </summary>
		RidgePurlin,							
		/// <summary> RidgeTile </summary>
		RidgeTile,	
		/// <summary> Boarding </summary>
		Boarding,									
		/// <summary> VergeTile </summary>
		VergeTile,							
		/// <summary> WallDiffSolid </summary>
		WallDiffSolid,	
		/// <summary> The living surface colour </summary>
		LivingSurface,	
		/// <summary> the outside surface colour </summary>
		OuterSurface,
		// names of another version 006 uses
		GypsumBoard = InternalCladding,
		Unknown
	};
	#endregion

	#region eRoofComponentType
	/// <summary>
	/// Type determine the Roof component type
	/// </summary>
	public enum RoofComponentType
	{
		/// <summary>Rafter </summary>
		Rafter = 0,	
		/// <summary> CollarBeam </summary>
		CollarBeam = 1,
		/// <summary> CentrePurlin </summary>
		CentrePurlin = 3,
		/// <summary> RidgePurlin </summary>
		RidgePurlin = 4,
		/// <summary>HipValleyRafter</summary>
		HipValleyRafter = 5,
		/// <summary> CollarBoard </summary>
		CollarBoard = 6,
		// names of another version 006 uses
		ePurlin = CentrePurlin,
		eTie = 7
	};
	#endregion

	#region eRoofSectionType	 
	///<summary>Indicates the types of section</summary>
	public enum RoofSectionType
	{
		///<summary>Surface: Hipped </summary>
		Hipped, //0
		///<summary>Surface: Mansard</summary>
		Mansard, //1
		///<summary>Surface: Mansard Extended</summary>
		MansardEx, //2
		///<summary>Surface: Gable End</summary>
		GableEnd, //3 
		///<summary>Surface: Hipped Gable End</summary>
		HippedGableEnd, //4
		///<summary>Surface: Hipped Gable End With Hole</summary>
		HippedGableEndWithHole, //5
		///<summary>Surface: Dormer Gable Triangle</summary>
		DormerTriangleWing, //6
		///<summary>Surface: Dormer Gable Trapezoidal</summary>
		DormerTrapezWing, //7
		///<summary>Surface: Dormer Gable Arc</summary>
		DormerArcWing, //8
		///<summary>Surface: Dormer Gable Eyebrow</summary>
		DormerEyebrowWing //9
	}
	#endregion

	#region eRoofLayerType	 
	///<summary>Indicates the types of layer</summary>
	public enum RoofLayerType
	{
		///<summary>Roof construction</summary>
		RoofConstruction,
		///<summary>Roof cladding top</summary>
		RoofCladdingTop,
		///<summary>Roof construction bottom</summary>
		RoofConstructionBottom,
	}
	#endregion

  /// <summary>
  /// Only eVertical is numbered. eRotatedLocal and eRotatedGlobal follow as 1 and 2.
  /// </summary>
  public enum ePurlinLocationType
  {
    eVertical = 0,
    eRotatedLocal,
    eRotatedGlobal
  }

  /// <summary>
  /// The member name eVertial is spelled as it stands. eLapJoint is 1.
  /// </summary>
  public enum eRafterRidgeType
  {
    eVertial = 0,
    eLapJoint,
    // names of another version (006's Crease and EavesCap)
    eNeighbour,
    eNone,
    // names of another version 006 uses
    eRidge,
    eRafter,
    // names of another version (006's timber structure)
    Sloped,
    Sticked
  }

  /// <summary>
  /// OnCeiling is 0 and so is the default for an unset field.
  /// </summary>
  public enum eSupportingPoint { OnCeiling = 0, OnRafters = 1, Column = 2 };

  #region ePurlinBurrType
  /// <summary>
  /// Perpendicular surface to levelset (Burr)
  /// </summary>
  public enum ePurlinBurrType
  {
    /// <summary>
    /// eNothing is 0. eTopSide and eDoubleSide follow as 1 and 2.
    /// </summary>
    eNothing = 0,
    eTopSide,
    eDoubleSide,
    // names of another version (006's section pair drawing)
    InBarge,
    OutBarge,
    Middle
  }
  #endregion

	#region eDormerTypes
	/// <summary>
	/// Enum lists all available dormer types  
	/// </summary>
	public enum eDormerTypes
	{
		/// <summary>New Dormer Types: 22.05.07
		/// 0 = shed 
		/// 1 = gable 
		/// 2 = triangle 
		/// 3 = hip
		/// 4 = trapezoidal
		/// 5 = arc
		/// 6 = eyebrow
		/// </summary>
		Shed,
		/// <summary> Gable </summary>
		Gable,
		/// <summary> Triangle </summary>
		Triangle,
		/// <summary> Hip </summary>
		Hip,
		/// <summary> Trapezoidal </summary>
		Trapezoidal,
		/// <summary> Arc </summary>
		Arc,
		/// <summary> Eyebrow </summary>
		Eyebrow,
		// name of another version
		Prismatic
	}
  #endregion

  #region ePurlinAlignment
  /// <summary>
  /// eMiddle is 0 and the default. eFixPlumbDistance is 1.
  /// </summary>
  public enum ePurlinAlignment { eMiddle = 0, eFixPlumbDistance, /* name of another version */ bu_Free = eFixPlumbDistance };
  #endregion

  #region Collar Beam Types
  /// <summary>
  /// BothSides is 0 and the default. Central, Left and Right follow as 1 to 3.
  /// </summary>
  public enum eCollarBeamPos
  {
    BothSides = 0,
    Central,
    Left,
    Right,
    // name of another version 006 uses
    eDuplicate = BothSides
  }
  #endregion

  #region Crease Types
  /// <summary>
  /// Linear is 0 and the default. The wing forms and Shed follow as 1 to 5 in declared order.
  /// </summary>
  public enum eCreaseTyp
  {
    Linear = 0,
    WingArc,
    WingEyebrow,
    WingTrapezoidal ,
    WingTriangle,
    Shed,
    NotUsed,
    // names of another version (006's Crease, Section, SectionPairCalculator)
    eTopAligned,
    Hipp,
    Dormer,
    // name of another version (006's timber structure: a crease without purlin axes)
    lsarei_norm
  } 
  #endregion

  #region eRoofSolidDormerType
  /// <summary>
  /// Alle Dachs√§chlinseln
  /// Nur die f√ºr eine Dachsschleper/st√ºmpfe mit angeh√§ngte Dachsfl√§chen
  /// Nur die f√ºr alle Dachfl√§chen mit evtl. 2 Lochfenster
  /// </summary>
  public enum eRoofSolidDormerType
  {
    /// <summary>alle Dachs√§chlinseln</summary>
    withDormers = 0,

    /// <summary>nur die f√ºr eine Dachsschleper/st√ºmpfe mit angeh√§ngte Dachsfl√§chen</summary>
    onlyDormers,

    /// <summary>Nur die f√ºr alle Dachfl√§chen mit evtl. 2 Lochfenster</summary>
    onlyRoofSurfaces,

    // names of another version 006 uses: the parent roof clipped without its dormers, a dormer's own void
    ClippedParent = onlyRoofSurfaces,
    Void = onlyDormers
  };
  #endregion

	#region eRoofSolidTyp
	/// <summary>
	/// Indicate the element used as support
	/// </summary>
	public enum eRoofSolidTyp
	{	
	  /// <summary>Oberkannte Konstruktions</summary>
		AboveConstructionLayer = 0,

    /// <summary>Oberkante Innenverkleidung Oberseite</summary>
    BelowTopSideOfIntenalCladdingLayer,

    /// <summary>Oberkante Tragwerk Unterseite</summary>
    AboveRoofStructureBottom,
    
    /// <summary>Oberkante Innenverkleidung unten</summary>
    AboveInternalCladding,
		
		/// <summary>Oberkante Sparen</summary>
		AboveRaftersCladding,
		
		/// <summary>
		/// Nothing is 5, not 0. A zero-initialised value therefore means AboveConstructionLayer,
		/// not Nothing.
		/// </summary>
		Nothing,

    /// <summary>
    /// Implicit value 6. It comes after Nothing, so inserting a member earlier shifts it.
    /// </summary>
    AboveRafters,

		/// <summary>
		/// Implicit value 7, the last member.
		/// </summary>
		AboveCladding,

		/// <summary>name of another version 006 uses for the internal cladding layer</summary>
		POLE_LYRCLAD = AboveInternalCladding
	};
    #endregion

	#region eVisibleSurfaceOptions
	/// <summary>
	/// Indicates wich surfaces to generate.
	/// </summary>
	public enum eVisibleSurfaceOptions
	{
		/// <summary>
		/// None is 0, so by default no surfaces are generated.
		/// </summary>
		None,
		HoleRoof,
		OuterRoof,
		// name of another version 006 uses (the option that builds the soffit plates too)
		OnlySoffit = HoleRoof
	};
  #endregion

	/// <summary>
	/// Implicit values 0 to 3 in declared order.
	/// </summary>
	public enum JampSillVariable
	{
		EavesHeight_d,
		DistancetoKerv_r,
		Distance_a,
		SupportHeight_h,
		// name of another version
		Height = SupportHeight_h
	};
}
