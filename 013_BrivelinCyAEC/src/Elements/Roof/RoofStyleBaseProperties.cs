using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyCatalog;
using Brivelin.CyAEC.Materials;
using Brivelin.Preview;

using GarmeZo;


namespace Brivelin.CyAEC.Elements.Roof
{


	/// <summary>
	/// This is the basic parameter set of a GarmeZoStyle.
	/// </summary>
	[Serializable]
	public abstract class RoofStyleBaseProperties : AECProperties, ICyDialogDefaultsProvider
	{
		#region Member-Variables
		private RoofSectionList				roofSections 			= new RoofSectionList();
		private RoofSection					defaultSection	    	= new RoofSection(new Line3(0.0, 0.0, 0.0, 1.0, 0.0, 0.0));
		private RoofCladdingProperties		claddingProps			= new RoofCladdingProperties();
		private double						defaultKerfDepth		= 0.025;
		private VergeDetailsProperties     	defaultVergeProps    	= new VergeDetailsProperties();
		private Vector2                    	sizeHipValleyRafter   	= new Vector2(0.12, 0.24);
		private Vector2                    	sizeValleyBoard       	= new Vector2(0.3, 0.06);
		private eVisibleSurfaceOptions      surfacesOptions;
		private double						mdVisibleSurThickness	= 0.010;
		private Transform3DList				trans3DColl;
		internal BrivelinPreview			preview3D;
		internal AECRoofElement				previewObject;

		/// <summary>
		/// These flags are static, so all roof styles share them and the last ReadDefaults or
		/// setter wins.
		/// </summary>
		private static bool					mbRoofDimsNoDialog		= true;
		private static bool					mbCladdingNoDialog		= true;
		private static bool					mbCladdingInsideShow	= true;
		private static bool					mbCorniceShow			= true;
		private static bool					mbRoofSchematicalShow	= false;
		#endregion


		public RoofStyleBaseProperties( Type baseObjectType, int subType ) : base(baseObjectType, subType)
		{
			// One texture transform per roof material, indexed by the material's enum value.
			trans3DColl = new Transform3DList(Enum.GetValues(typeof(RoofMaterial)).Length);
		}


		public RoofStyleBaseProperties( RoofStyleBaseProperties source ) : base(source)
		{
			// Sized from the source so that CopyValuesFrom on the transform list finds matching
			// entries.
			trans3DColl = new Transform3DList(source.trans3DColl.Count);
			this.CopyValuesFrom(source);
		}


		#region Serialization
		public RoofStyleBaseProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			sizeHipValleyRafter 	= (Vector2)info.GetValue(A.PP.L(57674), typeof(Vector2));
			sizeValleyBoard			= (Vector2)info.GetValue(A.PP.L(57713), typeof(Vector2));
			defaultSection 			= (RoofSection)info.GetValue(A.PP.L(57744), typeof(RoofSection));
			defaultKerfDepth		= (double)info.GetValue(A.PP.L(57568), typeof(double));
			defaultVergeProps 		= (VergeDetailsProperties)info.GetValue(A.PP.L(57773), typeof(VergeDetailsProperties));
			roofSections 			= (RoofSectionList)info.GetValue(A.PP.L(57808), typeof(RoofSectionList));
			claddingProps 			= (RoofCladdingProperties)info.GetValue(A.PP.L(57833), typeof(RoofCladdingProperties));
			trans3DColl	 			= (Transform3DList)info.GetValue(A.PP.L(51163), typeof(Transform3DList));

			// These two values are read separately because stored data may lack them; then the
			// field defaults (no options, 0.010 thickness) remain.
			try
			{
				surfacesOptions 		= (eVisibleSurfaceOptions)info.GetValue(A.PP.L(57860), typeof(eVisibleSurfaceOptions));
				mdVisibleSurThickness	= (double)info.GetValue(A.PP.L(57891), typeof(double));
			}
			catch	{}

			// Runs last, after the material list from the base class and the transform list have
			// both been restored.
			_completeMaterials();
		} 


		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue(A.PP.L(57674), sizeHipValleyRafter);
			info.AddValue(A.PP.L(57713), sizeValleyBoard);
			info.AddValue(A.PP.L(57744), defaultSection);
			info.AddValue(A.PP.L(57568), defaultKerfDepth);
			info.AddValue(A.PP.L(57773), defaultVergeProps);
			info.AddValue(A.PP.L(57808), roofSections);
			info.AddValue(A.PP.L(57833), claddingProps);
			info.AddValue(A.PP.L(51163), trans3DColl);
			info.AddValue(A.PP.L(57860), surfacesOptions);
			info.AddValue(A.PP.L(57891), dVisibleSurThickness);
		} 
		#endregion


		/// <summary>
		/// Adds default materials for roof materials missing in a stored material list.
		/// </summary>
		private void _completeMaterials()
		{
			Array rms = Enum.GetValues(typeof(RoofMaterial));

			// An empty list is left alone; only a list shorter than the number of roof materials
			// is topped up. Entries are appended by enum position, so a list with 3 of 5 materials
			// gets defaults for indices 3 and 4.
			if (materials.Count > 0 && materials.Count < rms.Length)
			{
				for (int i = materials.Count; i < rms.Length; i++)
				{
					string         matName  = AECManager.MaterialDatabase.GetDefaultMaterialName(string.Format(A.PP.L(57179), rms.GetValue(i)));
					AECMaterial    material = AECManager.MaterialDatabase.CreateMaterial(matName, false, true);
					materials.Add(material);
				}

				// Adding materials means every texture transform is reset and the list grown to
				// match, so stored transforms are replaced by defaults here.
				_checkMaterialSize();
			}
		}


		/// <summary>
		/// Merges roof sections which lie on almost the same line in opposite direction
		/// and moves their end points to the intersections with the neighbouring sections.
		/// </summary>
		protected void JustifyRoofSections()
		{
			// Any failure leaves the sections partly adjusted and is not reported.
			try
			{
				//List-Definition
				List<Vector3> normalsOfSections = new List<Vector3>();
				bool[]  		paths    		= new bool[this.RoofSections.Count];

				int idPath=0;
				//Save all direction vectors of the roof sections
				foreach (RoofSection roofLine in this.RoofSections)
				{
					normalsOfSections.Add(Vector3.Normalize(roofLine.ReferenceEdge.p2 - roofLine.ReferenceEdge.p1));
					paths[idPath] = false;	//initiate variable array paths with false;
					idPath += 1;
				}

				//Search for lines of opposite direction with a tolerance of 0.01 degree
				//and mark them as a path and irrelevant for further search 
				double AngleNearZero = 1 - Util.Cos(1.0e-2*Math.PI/180d); 
				double DisNearZero = 0.005;
				for(int idFor=0; idFor<paths.Length; idFor++)
				{
					//current RoofLine is not a path
					if(!paths[idFor])
					{
						//List of the Lines have almost the same positions 
						List<int> pathLines = new List<int>(); 
						pathLines.Add(idFor);

						for (int idWhi=0; idWhi<paths.Length; idWhi++)
						{
							if(!paths[idWhi] && idFor!=idWhi)
							{
								//Test the angle between the lines
								double angle = 1+Vector3.DotProduct(normalsOfSections[idFor], normalsOfSections[idWhi]);
								if(angle<AngleNearZero)
								{
									//exactly opposite lines are not adjusted
									if(Util.Abs(angle)>1.0e-14)
										pathLines.Add(idWhi);

									// Both sections are marked as soon as one match is found, so
									// each section belongs to at most one path and is skipped by
									// later outer iterations.
									paths[idFor] = paths[idWhi] = true;
								}
							}
						}

						if(pathLines.Count>=2)
						{
							int idCurLine1 = idFor;
							double lengthsLine = this.RoofSections[idFor].ReferenceEdge.Length;

							// The tolerance of 1e-8 makes a later section of practically equal
							// length win, so among equal lengths the last one in the list becomes
							// the reference.
							foreach(int idAs in pathLines.ToArray())
							{
								//reference to the longest line;
								if(this.RoofSections[idAs].ReferenceEdge.Length>lengthsLine -1e-8)
								{
									lengthsLine = this.RoofSections[idAs].ReferenceEdge.Length;  
									idCurLine1 = idAs;
								}							
							} 

							foreach(int idCurLine2 in pathLines)
							{
								if(idCurLine2!=idCurLine1)
								{
									//the idCurLine1 refered to the best line for the further search;
									int indexPreLine = idCurLine2;
									// Neighbours wrap around the list, which treats the sections
									// as a closed outline: the section after the last is index 0,
									// the one before index 0 is the last.
									int indexNextLine = idCurLine2 + 1;
									if (indexNextLine >= paths.Length)
										indexNextLine = 0; // Set to first Element	
									int indexPostLine = idCurLine2 - 1;
									if (indexPostLine < 0)
										indexPostLine = paths.Length -1; // Set to last Element						

									//List of the Three line which have almoust same position
									Line3 curLine2 = this.RoofSections[indexPreLine].ReferenceEdge;
									Line3 preLine = this.RoofSections[indexPostLine].ReferenceEdge;	
									Line3 nextLine = this.RoofSections[indexNextLine].ReferenceEdge;

									// A copy of the untouched edge is kept because the distance
									// tests below must use the end points as they were before
									// re-alignment.
									Line3 curLine1Pri = new Line3(curLine2); //primary line from current line for the further operation	

									//align the line with the direction of idCurLine1 around its middle
									Vector3 pMiddleCur = 0.5*(curLine2.p1 + curLine2.p2);
									double MiddleHalfLength = curLine2.Length/2;
									Vector3 directionCur = new Vector3(normalsOfSections[idCurLine1]);
									// The reference direction is flipped where it points against
									// this section, so the section keeps its own orientation and
									// only loses its small angular deviation; its length and
									// midpoint stay the same.
									if(Vector3.DotProduct(normalsOfSections[idCurLine1], normalsOfSections[indexPreLine])<-1e-6)
										directionCur *= -1;
									curLine2.p1 = pMiddleCur - (directionCur*MiddleHalfLength);
									curLine2.p2 = pMiddleCur + (directionCur*MiddleHalfLength);

									//moves the common end points to the intersection with the neighbouring lines
									if(curLine1Pri.p2.GetDistanceTo(nextLine.p1)<DisNearZero)
									{								   
										IntersectionResult curInt = curLine2.Intersection(nextLine);
										if(curInt.IsIntersecting)
										{
											curLine2.p2.CopyValuesFrom(curInt.Intersection3);
											nextLine.p1.CopyValuesFrom(curInt.Intersection3);
										}
									}
									if(curLine1Pri.p1.GetDistanceTo(preLine.p2)<DisNearZero)
									{
										IntersectionResult curInt = curLine2.Intersection(preLine);
										if(curInt.IsIntersecting)
										{
											curLine2.p1.CopyValuesFrom(curInt.Intersection3);
											preLine.p2.CopyValuesFrom(curInt.Intersection3);
										}
									}						
								}
							}
						}
					}
				}
			}
			catch
			{
			}
		}


		/// <summary>
		/// Returns the roof sections, optionally including the sections of the dormers.
		/// </summary>
		/// <param name="withDormers"></param>
		/// <returns></returns>
		public RoofSectionList GetSections(bool withDormers)
		{
			RoofSectionList mainSections = this.RoofSections;
			RoofSectionList result = new RoofSectionList();
			result.AddRange(mainSections);

			if (withDormers)
			{
				//dormers are stored on the corresponding roof section
				foreach (RoofSection roofSection in mainSections)
					if (roofSection.mTheDormers != null)
						foreach(BaseDormer dormer in roofSection.mTheDormers)
							 result.AddRange(dormer.DetermineDormerRoofSections());
			}

			return result;
		}


		public void Clear()  
		{
			roofSections.Clear();
		}


		/// <summary>
		/// Converts the Style-Parameters in a GarmeZoStyle Control.
		/// </summary>
		/// <param name="destination"></param>
		public void CopyValuesTo( GarmeZoStyle destination )  
		{
			if (destination == null)
				throw new BaseArgumentNullException( "destination" );

			// The destination is emptied first so repeated calls do not duplicate sections.
			destination.Clear();
			// Dormer ids are numbered from 1 across all sections of the destination.
			int ids = 1;

			foreach(RoofSection section in this.roofSections)
			{
				GarmeZoSection newSection = new GarmeZoSection(section.ReferenceEdge);

				RoofSection.CopyValuesTo(section, newSection);

				destination.AddSection( newSection );

				if (section.mTheDormers != null)
					foreach(BaseDormer dormer in section.mTheDormers)
					{
						dormer.CheckSections();
						dormer.CopyValuesToGarmeZo( newSection, destination, ids++ );
					}
			}
		}


		/// <summary>
		/// All visible Surfaces of the container
		/// </summary>
		/// <returns>Surfaces of the Polyhedron</returns>
		public Poly3List GetSurfaces()
		{
			return GetSurfaces(RoofSurfaceFlags.All);
		}


		/// <summary>
		/// Get all visible surfaces of the container
		/// </summary>
		/// <param name="surfaceFlags">decides which surfaces are returned and in which coordinates</param>
		/// <returns>Surfaces</returns>
		public Poly3List GetSurfaces(RoofSurfaceFlags surfaceFlags)
		{
			try
			{
				Poly3List surfaces = new Poly3List();
				Matrix34  mat34    = null;

				foreach (RoofSection section in RoofSections)
				{
					// The translation is computed once from the first section whose parent is a
					// roof element; without the flag or such a parent, null is passed and surfaces
					// stay in local coordinates.
					if (mat34 == null)
					{
						if (FlagSet.AnyFlagsSet(surfaceFlags, RoofSurfaceFlags.GlobalCoordinates))
						{
							AECRoofElement roof = section.ParentObject as AECRoofElement;

							if (roof != null)
								mat34 = Matrix34.Translation(0, 0, roof.GetLevelZ());
						}
					}

                    Poly3List sectionSurfaces = new Poly3List();
					A.RoofSectionGroup.AddSurfaces(mat34, section, sectionSurfaces);
                    if (FlagSet.AnyFlagsSet(surfaceFlags, RoofSurfaceFlags.NoDormer))
                    {
                        // Only the first surface decides: a section whose first surface comes from
                        // a dormer, or is not a GarmeZoSurface, contributes nothing when dormers
                        // are excluded.
                        if (sectionSurfaces.Count > 0)
                        {
                            GarmeZoSurface rs = (sectionSurfaces[0] as GarmeZoSurface);
                            if (rs != null && !rs.IsFromDormer)
                                surfaces.AddRange(sectionSurfaces);
                        }
                    }
                    else
                        surfaces.AddRange(sectionSurfaces);
				}

				return surfaces;
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, A.PP.L(57206), ex.StackTrace, LoggingType.Error);
				// Callers get null, not an empty list, on any failure.
				return null;
			}
		}


		/// <summary>
		/// The AdaptRoofSections methods replaces the parameters of a set of RoofSections 
		/// by the respectively parameters of a certain roofsection.
		/// </summary>
		/// <param name="currentSectionIndex">Index of the section whose shape the adaptable sections will own.</param>
		/// <param name="indexList">List of the indices of the sections which should get adjusted.</param>
		public void AdaptRoofSections(int currentSectionIndex, int[] indexList)
		{
			RoofSection currentSection = RoofSections[currentSectionIndex];
			
			for ( int i = 0 ; i < indexList.Length ; ++i )
			{
				RoofSection refSection = RoofSections[indexList[i]];

				// Every target section gets its own cloned creases so later edits to the current
				// section do not affect them.
				refSection.Type = currentSection.Type;

				refSection.RoofCreases.Clear();

				foreach (RoofCrease rc in currentSection.RoofCreases)
					refSection.RoofCreases.Add(rc.Clone() as RoofCrease);
			}

			// Throws on an index outside the section list before any change to that target is
			// made.
			FireUpdateDialog(null);
		}



		public virtual void ApplyDataInternal()
		{
		}


		public void StartFireUpdateDialog()
		{
			// Sections are cleared before the update so the dialog starts from an empty roof.
			RoofSections.Clear();
			FireUpdateDialog(null);
		}
	

		#region Materials
		internal void _checkMaterialSize()
		{
			// Create a default texture transformation for every material
			int nMats   = materials.Count;
			int nTrafos = trans3DColl.Count;
			// Transforms correspond to materials by index; existing ones are reset to identity,
			// missing ones appended. Surplus transforms beyond the material count are kept.
			for(int i=0; i < nMats; i++)
			{
				if (i < nTrafos)
					trans3DColl[i].Reset();
				else
					trans3DColl.Add(new CyMath.Transform3D());
			}

			// Ridge and outer gutter textures are turned by 90° about Z; the index check skips the
			// rotation when the enum value is 0 or no transform exists for it.
			int id = (int)RoofMaterial.RidgeTile;
			if (id > 0 && id < trans3DColl.Count)
				trans3DColl[id].Matrix.InitZRotated(Util.HalfPI);

			id = (int)RoofMaterial.RainGutter;
			if (id > 0 && id < trans3DColl.Count)
				trans3DColl[id].Matrix.InitZRotated(Util.HalfPI);
		}


		public override void CreateDefaultMaterials()
		{
			// Visual materials are disposed before clearing so that replacing the list does not
			// leave them held.
			if (materials.Count > 0)
			{
				materials.DisposeVisuMaterials();
				materials.Clear();
			}

			// Materials are added in enum order, which is the index the transform list and user
			// material store rely on.
			foreach(object rm in Enum.GetValues(typeof(RoofMaterial)))
			{
				string         matName  = AECManager.MaterialDatabase.GetDefaultMaterialName(string.Format(A.PP.L(57179), rm));
				AECMaterial    material = AECManager.MaterialDatabase.CreateMaterial(matName, false, true);
				materials.Add(material);
			}

			_checkMaterialSize();
		}


		public override Transform3DList TextureTransformList { get { return trans3DColl; } }

		
		#endregion
		#region IDialogDefaultsProvider Member
		public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cc = eventArgs.ConfigCategory;

			if (cc == null)
				return false;

			CyConfigOption option = cc.Options[A.PP.L(57229)];
			// Each option falls back to the field initial value when missing or null; option.Value
			// must hold the expected type or the cast throws.
			mbCladdingNoDialog = (option != null && option.Value != null) ? (bool) option.Value : true;

			option = cc.Options[A.PP.L(57268)];
			mbCladdingInsideShow = (option == null || option.Value == null) || (bool) option.Value;

			option = cc.Options[A.PP.L(57309)];
			mbCorniceShow = (option != null && option.Value != null) ? (bool) option.Value : true;

			option = cc.Options[A.PP.L(57350)];
			mbRoofDimsNoDialog = (option != null && option.Value != null) ? (bool) option.Value : true;

			option = cc.Options[A.PP.L(57385)];
			mbRoofSchematicalShow = (option != null && option.Value != null) ? (bool) option.Value : false;

			option = cc.Options[A.PP.L(57420)];
			sizeHipValleyRafter.x = (option != null && option.Value != null) ? (double) option.Value : 0.12;

			option = cc.Options[A.PP.L(57461)];
			sizeHipValleyRafter.y = (option != null && option.Value != null) ? (double) option.Value : 0.24;

			option = cc.Options[A.PP.L(57502)];
			sizeValleyBoard.x = (option != null && option.Value != null) ? (double) option.Value : 0.30;

			option = cc.Options[A.PP.L(57535)];
			sizeValleyBoard.y = (option != null && option.Value != null) ? (double) option.Value : 0.06;

			option = cc.Options[A.PP.L(57568)];
			defaultKerfDepth = (option != null && option.Value != null) ? (double) option.Value : 0.025;

			// Transforms are rebuilt from scratch with one entry per roof material, defaulting to
			// identity when no stored matrix exists.
			trans3DColl = new Transform3DList();
			for (int i = 0 ; i < Enum.GetValues(typeof(RoofMaterial)).Length ; i++)
			{
				Transform3D t3d = new Transform3D();
				
				#pragma warning disable 168
				int         i2  = trans3DColl.Add(t3d);
				#pragma warning restore
				
				option          = cc.Options[A.PP.L(57601) + (RoofMaterial) i];
				t3d.Matrix      = (option != null && option.Value != null) ? (Matrix4) option.Value : Matrix4.identityMatrix;
			}

			if (materials.Count > 0)
			{
				materials.DisposeVisuMaterials();
				materials.Clear();
			}

			Array rms = Enum.GetValues(typeof(RoofMaterial));
			for (int i=0; i < rms.Length; i++)
			{
				// Per-index user materials override the database defaults; a missing entry gets
				// the default material for that roof material name.
				AECMaterial material = AECManager.UserMaterials[UniqueTypeDescription, subType, i];

				if (material == null)
				{
					string mat = A.PP.L(57634) + rms.GetValue(i).ToString();
					material   = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(mat), false, true);
				}

				#pragma warning disable 168
				int         i2  = materials.Add(material);
				#pragma warning restore
			}

			#pragma warning disable 168
			bool        b1  = claddingProps.ReadDefaults( eventArgs );
			bool        b2  = defaultVergeProps.ReadDefaults( eventArgs );
			bool        b3  = defaultSection.ReadDefaults( eventArgs );
			bool        b4  = DefaultCrease.ReadDefaults( eventArgs );
			#pragma warning restore

			// use standard materials; when there aren't defined user materials loaded.
			if (materials.Count == 0)
				CreateDefaultMaterials();

			return true;
		}


		public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory cc = eventArgs.ConfigCategory;

			if (cc != null)
			{
				CyConfigOption option;

				// The second argument asks the category to create the option when absent; a null
				// result is skipped.
				option = cc.Options[A.PP.L(57229), true];
				if (option != null)
					option.Value = mbCladdingNoDialog;

				option = cc.Options[A.PP.L(57268), true];
				if (option != null)
					option.Value = mbCladdingInsideShow;

				option = cc.Options[A.PP.L(57309), true];
				if (option != null)
					option.Value = mbCorniceShow;

				option = cc.Options[A.PP.L(57350), true];
				if (option != null)
					option.Value = mbRoofDimsNoDialog;

				option = cc.Options[A.PP.L(57385), true];
				if (option != null)
					option.Value = mbRoofSchematicalShow;

				option = cc.Options[A.PP.L(57420), true];
				if (option != null)
					option.Value = sizeHipValleyRafter.x;

				option = cc.Options[A.PP.L(57461), true];
				if (option != null)
					option.Value = sizeHipValleyRafter.y;

				option = cc.Options[A.PP.L(57502), true];
				if (option != null)
					option.Value = sizeValleyBoard.x;

				option = cc.Options[A.PP.L(57535), true];
				if (option != null)
					option.Value = sizeValleyBoard.y;

				option = cc.Options[A.PP.L(57568), true];
				if (option != null)
					option.Value = defaultKerfDepth;

				for (int i = 0 ; i < trans3DColl.Count ; i++)
				{
					option = cc.Options[A.PP.L(57601) + (RoofMaterial) i, true];
					if (option != null)
						option.Value = trans3DColl[i].Matrix;
				}

				#pragma warning disable 168
				bool        b1   = defaultSection.WriteDefaults( eventArgs );
				bool        b2   = DefaultCrease.WriteDefaults( eventArgs );
				bool        b3   = defaultVergeProps.WriteDefaults( eventArgs );
				bool        b4   = claddingProps.WriteDefaults( eventArgs );
				#pragma warning restore
			}

			// User materials are stored even when there is no config category, keyed by type,
			// subtype and index.
			for (int i = 0 ; i < materials.Count ; i++)
				AECManager.UserMaterials.Add(new AECMaterialContainerElement(UniqueTypeDescription, subType, i, materials[i] as AECMaterial));

			AECManager.UserMaterials.Write();
			return true;
		}
		#endregion
		#region Preview
		public BrivelinPreview Preview3D
		{
			get { return preview3D; }
			set 
			{
				try
				{
					// Handlers are removed from the old preview before switching, so one preview
					// never raises events into two owners and a re-set does not double-subscribe.
					if (preview3D != null)
					{
						preview3D.ObjectClicked		-= OnPreviewObjectClicked;
						preview3D.ObjectPicked 		-= OnPreviewObjectPicked;
					}

					preview3D = value;

					if (preview3D != null)
					{
						preview3D.ObjectClicked	+= OnPreviewObjectClicked;
						preview3D.ObjectPicked += OnPreviewObjectPicked;
					}
				}
				catch (System.Exception ex)
				{
					Logging.Log(this, A.PP.L(57655), ex, LoggingType.Error);
				}
			}
		}
		#endregion

		internal virtual void OnPreviewObjectClicked(object sender, IObjectPickedEventArgs e)
		{}

		internal virtual void OnPreviewObjectPicked(object sender, IObjectPickedEventArgs e)
		{}

		#region Properties
		/// <summary>
		/// Whether the dialog displays the ReferenceEdge
		/// </summary>
		public bool ShowRoofStructure
		{
			get				{ return mbRoofDimsNoDialog;  }
			set				{ mbRoofDimsNoDialog = value; }
		}


		/// <summary>
		/// Whether the dialog displays the Cladding
		/// </summary>
		public bool ShowCladdingDetails
		{
			get				{ return mbCladdingNoDialog;  }
			set				{ mbCladdingNoDialog = value; }
		}


		/// <summary>
		/// Whether the dialog displays the internal Cladding
		/// </summary>
		public bool ShowInternalCladding
		{
			get				{ return mbCladdingInsideShow;  }
			set				{ mbCladdingInsideShow = value; }
		}


		/// <summary>
		/// Whether the dialog displays the cornice
		/// </summary>
		public bool ShowPrincipalCornice
		{
			get				{ return mbCorniceShow;  }
			set				{ mbCorniceShow = value; }
		}

	
		/// <summary>
		/// Whether the roof shows detailed or schematically
		/// </summary>
		public bool ShowSchematically
		{
			get				{ return mbRoofSchematicalShow;  }
			set				{ mbRoofSchematicalShow = value; }
		}


		/// <summary>
		/// A List of all RoofSections
		/// </summary>
		public virtual RoofSectionList RoofSections
		{
			get { return roofSections; }
		}


		/// <summary>
		/// The default Cladding Properties
		/// </summary>
		public RoofCladdingProperties CladdingProps
		{
			get { return claddingProps; }
			set { claddingProps = value; }
		}


		/// <summary>
		/// The default Depth for the Kerf
		/// </summary>
		public double DefaultKerfDepth
		{
			get { return defaultKerfDepth; }
			set { defaultKerfDepth = value; }
		}


		/// <summary>
		/// The default roof section
		/// </summary>
		public RoofSection DefaultSection
		{
			get { return defaultSection; }
			set { defaultSection = value; }
		}


		/// <summary>
		/// Assumes the default section has at least one crease; an empty list throws here.
		/// </summary>
		public RoofCrease DefaultCrease
		{
			get { return DefaultSection.RoofCreases[0]; }
		}

		/// <summary>
		/// The default verge properties
		/// </summary>
		public VergeDetailsProperties DefaultVergeProps
		{
			get { return defaultVergeProps; }
		}


		/// <summary>
		/// The desired dimentions of the hip rafter respective the ridge
		/// </summary>
		public Brivelin.CyMath.Vector2 SizeHipValleyRafter
		{
			get { return sizeHipValleyRafter; }
			set { sizeHipValleyRafter = value; }
		}


		/// <summary>
		/// The desired dimentions of the valley board
		/// </summary>
		public Vector2 SizeValleyBoard
		{
			get { return sizeValleyBoard; }
			set { sizeValleyBoard = value; }
		}


		public eVisibleSurfaceOptions SurfacesOptions
		{
			get { return surfacesOptions; }
			set { surfacesOptions = value; }
		}

		public double dVisibleSurThickness
		{
			get { return mdVisibleSurThickness; }
			set { mdVisibleSurThickness = value; }
		}
		#endregion


		private static void _copyValuesTo( RoofStyleBaseProperties destination, RoofStyleBaseProperties source)
		{
			destination.roofSections = new RoofSectionList();
			foreach(RoofSection section in source.roofSections)
			{
				RoofSection newSection = new RoofSection(section.ReferenceEdge);
				section.CopyValuesTo(newSection);
				int i = destination.roofSections.Add(newSection);
			}

			destination.sizeHipValleyRafter 	= source.sizeHipValleyRafter.Clone() as Vector2;
			destination.sizeValleyBoard			= source.sizeValleyBoard.Clone() as Vector2;
			destination.defaultSection  		= source.defaultSection.Clone() as RoofSection;
			destination.defaultVergeProps 		= source.defaultVergeProps.Clone() as VergeDetailsProperties;
			destination.DefaultKerfDepth   		= source.DefaultKerfDepth;
			// Cladding properties are cloned like the other members.
			destination.claddingProps			= source.claddingProps.Clone() as RoofCladdingProperties;
			// Requires the destination transform list to hold at least as many entries as the
			// source.
			destination.trans3DColl.CopyValuesFrom(source.trans3DColl);
			destination.surfacesOptions			= source.surfacesOptions;
			destination.dVisibleSurThickness    = source.dVisibleSurThickness;
		}


		#region ICyDialogData implementation
		/// <summary>
	    /// Copies all Values to an existing destination object<br/>
		/// The destination's type must be the same as this one.
	    /// </summary>
	    /// <param name="destination">
	    /// The object to receive all values from this one.
	    /// </param>
		public override void CopyValuesTo( CyDialogData destination ) 
		{
			if (destination == null)
				throw new BaseArgumentNullException( "destination" );

			if (destination == this)
				return;

			RoofStyleBaseProperties refData = destination as RoofStyleBaseProperties;
	    
			if (refData == null) 
				return;
	    
			base.CopyValuesTo( destination );
	    
			_copyValuesTo(refData, this);
		}  


		/// <summary>
	    /// Copies all Values from a source to this object<br/>
		/// The source has to be of the same type as this one.
	    /// </summary>
	    /// <param name="source">
	    /// The object to get all values from.
	    /// </param>
		public override void CopyValuesFrom( CyDialogData source ) 
		{
			if (source == null)
				throw new BaseArgumentNullException( "source" );

			if (source == this)
				return;
	    
			RoofStyleBaseProperties refData = source as RoofStyleBaseProperties;
	    
			if (refData == null) 
				return;

			base.CopyValuesFrom( source );
	    
			_copyValuesTo(this, refData);
		}  
		#endregion


		[Flags]
		public enum RoofSurfaceFlags
		{
			/// <summary>
			/// All is zero, so AnyFlagsSet tests with it never match; it means no restriction.
			/// </summary>
			All                = 0,        
			NoDormer           = 1,  
			GlobalCoordinates  = 2,
			// names of another version 006 uses (its IncludeDormers branch stops the search at the dormers)
			IncludeDormers     = NoDormer,
			Global             = GlobalCoordinates
		}
	}
}
