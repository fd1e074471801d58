/*
 * Models a trimmer beam around a roof opening and keeps one per-side "geometry edited by hand"
 * flag in sync between the beam and the TimberReplacementProperties of the roof window or chimney
 * it references. The beam's "Locations" NC attribute picks which of the four side flags is used,
 * with the same mapping in both directions. SetGeometricMutatedFlag(bool) writes the beam's state
 * into the replacement, and UpdateModified, GetRebuildElement and OnAppliedData drive it.
 * OnBaseObjectNotification copies the replacement's flag back into BeamProperties through
 * PROCESS_GEO_MANUEL_FLAG_CHECKING. The replacement is found through the beam's referenced Guids
 * by GET_REP_ELM, searching the parent BaseRoofShape.
 */
using System;
using System.Diagnostics;
using System.Runtime.Serialization;

using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Beams
{
	[Serializable]
	public class BeamTrimmerJoint : BaseNcBeam
	{
		/// <summary>
		/// Static cache shared by every trimmer. It is filled lazily by GetDefaultProperties and
		/// kept for the life of the process.
		/// </summary>
		private static BaseNcBeamProperties trimmerDefaultBeamProps = null;
		// The NC attribute holding the index of the tie piece a trimmer belongs to (set and read here only).
		private const string TIE_PIECE_KEY = "TIE_PIECE_KEY";

		/// <summary>
		/// Constructor 
		/// </summary>
		public BeamTrimmerJoint(Document doc, BaseNcBeamProperties properties)
			: base(doc, properties)
		{
		}

		/// <summary>
		/// Clone constructor 
		/// </summary>
		/// <param name="src"></param>
		public BeamTrimmerJoint(BeamTrimmerJoint src)
			: base(src)
		{
		}

		/// <summary>
		/// Serialized constructor 
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public BeamTrimmerJoint( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
		}
		#region Serializing
		/// <summary>
		/// Is called by the framework when serializing, makes sure
		/// base classes are serialized too
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			// The class keeps no instance fields of its own, so only the base data is written.
			base.GetObjectData(info, context);
		}
		#endregion

		/// <summary>
		/// Clone function
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			BeamTrimmerJoint cln = new BeamTrimmerJoint(this);
			// A copy gets a fresh Guid so it is a separate element; CloneUndo below keeps the Guid
			// so an undo snapshot restores the same identity.
			cln.objectGuid = Guid.NewGuid();
			return cln;
		}

		/// <summary>
		/// Required for undo / redo 
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			BeamTrimmerJoint cln = new BeamTrimmerJoint(this);
			return cln;
		}

		/// <summary>
		/// Define the name of the Element for the bill of material
		/// </summary>
		/// <param name="nameCase"></param>
		/// <returns></returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			// Only Standard lowercases the resource text; every other case, including UpperCase,
			// returns it as stored.
			switch (nameCase)
			{
				case TypeNameCase.FirstCharCapital:
				case TypeNameCase.Undefined:
					return ResourceHelper.GetString("EAEC.BillOfMaterialName.Trimmer");

				case TypeNameCase.Standard:
					return ResourceHelper.GetString("EAEC.BillOfMaterialName.Trimmer").ToLower();

				case TypeNameCase.UpperCase:
					return ResourceHelper.GetString("EAEC.BillOfMaterialName.Trimmer");

				default:
					return ResourceHelper.GetString("EAEC.BillOfMaterialName.Trimmer");
			}
		}

		/// <summary>
		/// Get rebuildElement 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="reason"></param>
		/// <returns></returns>
		public override object GetRebuildElement(Object sender, TreeMutationReason reason)
		{
			// Pushes a true flag into the referenced replacement before the base class builds the
			// rebuild element.
			if (reason == TreeMutationReason.Changed)
			{
				SetGeometricMutatedFlag( true );
			}
			return base.GetRebuildElement(sender, reason);
		}

		/// <summary>
		/// Check geometry mutation falgs
		/// </summary>
		/// <param name="eventArgs"></param>
		protected override void OnAppliedData( AppliedDataEventArgs eventArgs )
		{
			// Mirrors the beam's own geometrical manual bit into the replacement properties, so a
			// cleared bit clears the replacement side too.
			if (IsManuel(ComponentManuelFlags.geometrical) == true)
				SetGeometricMutatedFlag(true);
			else
				SetGeometricMutatedFlag(false);
			base.OnAppliedData( eventArgs );
		}

		/// <summary>
		/// Roof shape changes should be reflected back to element.
		/// </summary>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override bool IsMutableBy( Modifications modification )
		{
			// True as soon as any ObjectAltering bit is present in the modification mask,
			// regardless of other bits.
			if( FlagSet.AnyFlagsSet( modification, Modifications.ObjectAltering ) )
				return true;
			return false;

		}

		/// <summary>
		/// Compare with reference and update the geometry mutation flag.
		/// </summary>
		/// <param name="eventArgs"></param>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			// The base handler runs first; the reading-back of replacement flags below then
			// overwrites the geometrical bit in BeamProperties.
			base.OnBaseObjectNotification(eventArgs);

			BaseObjectEventDescription desc = eventArgs.Description;
			switch (desc)
			{
				case BaseObjectEventDescription.ElementDataChanged:
					{
						#region Can
						// Can possible be brought here anytime for reference change
						BaseRoofWindow bRW = eventArgs.Sender as BaseRoofWindow;
						if (bRW != null)
						{
							// A roof window holds a single replacement property, so it is fetched
							// by type rather than by enumeration.
							TimberReplacementProperties repProps = bRW.Properties.GetTypedObject(typeof(TimberReplacementProperties)) as TimberReplacementProperties;
							if (repProps != null)
							{
								PROCESS_GEO_MANUEL_FLAG_CHECKING(repProps);
							}
						}
						#endregion

						#region Chimney
						// Chimney can possible be brought here anytime for reference change
						BaseChimney chim = eventArgs.Sender as BaseChimney;
						if (chim != null)
						{
							TimberReplacementProperties repProps = null;
							// A chimney can carry several replacement properties; the first one
							// whose Type matches this trimmer's kind is used. A tie-piece trimmer
							// takes only TiePiece, any other trimmer only Rafter.
							IBasePropertiesEnumerator iPropEnum = chim.Properties.GetEnumerator();
							while (iPropEnum.MoveNext())
							{
								TimberReplacementProperties ite = iPropEnum.Current as TimberReplacementProperties;
								if (ite != null)
								{
									if( IsTiePieceTrimmer ) 
									{
										if( ite.Type == eReplacementTypes.TiePiece ) 
										{
											repProps = ite;
											break;
										}
									} else
									{
										if( ite.Type == eReplacementTypes.Rafter ) 
										{
											repProps = ite;
											break;
										}
									}
                                }
                            }

							// With no matching property the beam's flag is left as it was.
							if(repProps != null)
								PROCESS_GEO_MANUEL_FLAG_CHECKING(repProps);

						}
						#endregion
					}
					break;

				default:
					break;
			}

		}

		/// <summary>
		/// Set geometric mutated flag
		/// </summary>
		/// <param name="repProps"></param>
		private void PROCESS_GEO_MANUEL_FLAG_CHECKING(TimberReplacementProperties repProps)
		{
			// Without a "Locations" attribute, or with a value other than the four handled here,
			// nothing is changed.
			NcAttribute ncAttr = this.Bough.Attributes.Find("Locations");
			if (ncAttr == null)
				return;

			// The side mapping is rotated: Rgt reads Top, Btm reads Lft, Lft reads Rgt, Top reads
			// Btm. It matches the mapping used for writing in SetGeometricMutatedFlag(bool), so a
			// flag round-trips to the same side.
			if (ncAttr.mVal == "Rgt" )
            {
				SetGeometricMutatedFlag(BeamProperties, repProps.GeometricManuelTop);
				return;
			}

			if (ncAttr.mVal == "Btm")
			{
				SetGeometricMutatedFlag( BeamProperties, repProps.GeometricManuelLft);
				return;
			}

			if (ncAttr.mVal == "Lft")
			{
				SetGeometricMutatedFlag( BeamProperties, repProps.GeometricManuelRgt );
				return;
			}

			if (ncAttr.mVal == "Top")
			{
				SetGeometricMutatedFlag(BeamProperties, repProps.GeometricManuelBtm);
				return;
			}

        }

		/// <summary>
		/// Set geometric flag
		/// </summary>
		/// <param name="L"></param>
		/// <param name="M"></param>
		private void SetGeometricMutatedFlag(
			BaseNcBeamProperties L,
			bool M)
		{
			// Only the geometrical bit is touched; any other bits in ManuelStatus are kept. For
			// example, if the status holds geometrical plus one other flag, clearing leaves just
			// that other flag.
			if (M == true)
				L.ManuelStatus |= (int)ComponentManuelFlags.geometrical;
			else
			{
				int status = L.ManuelStatus;
				FlagSet.RemoveFlag(ref status, (int)ComponentManuelFlags.geometrical);
				L.ManuelStatus = status;
			}
		}

		/// <summary>
		/// Property to identify the Tie Piece Stud
		/// </summary>
		public bool IsTiePieceTrimmer {
			get
			{
				try
				{
					// Presence of the attribute alone marks a tie-piece trimmer; its value is not
					// read here, and any exception yields false.
					if (this.Bough.Attributes.Find(TIE_PIECE_KEY) != null)
						return true;
					else
						return false;
				}
				catch
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Property to get the Tie Piece layer index property
		/// </summary>
		public int TiePieceLayerIndex
		{
			get
			{
				try
				{
					NcAttribute ncAttr = this.Bough.Attributes.Find(TIE_PIECE_KEY);
					// Returns -1 both when the attribute is missing and when its text does not
					// parse as an int.
					if(ncAttr != null)
						return int.Parse(ncAttr.mVal);
					else
						return -1;
				}
				catch
				{
					return -1;
				}
			}
			set 
			{
				// Overwrites an existing attribute or adds a new one, so at most one TIE_PIECE_KEY
				// attribute is created through this setter. It has no exception guard.
				NcAttribute ncAttr = this.Bough.Attributes.Find(TIE_PIECE_KEY);
				if (ncAttr != null ) {
					ncAttr.mVal = value.ToString();
				} else {
					this.Bough.Attributes.Add( new NcAttribute( TIE_PIECE_KEY, value.ToString(), false ) );
				}
			}
		}

		/// <summary>
		/// Set the properties assiciated with the trimmer.
		/// </summary>
		/// <param name="mutated"></param>
		internal void SetGeometricMutatedFlag( bool mutated )
		{
			try
			{
				// The replacement is resolved from the beam's first referenced element that
				// GET_REP_ELM finds.
				AECElement repEle = GET_REP_ELM();
				if (repEle != null)
				{
					TimberReplacementProperties repProps = null;
					/// BaseRoofWindow's Replacement property is in the base properties
					if (repEle is BaseRoofWindow)
					{
						// A roof window's replacement property is a single typed entry in its
						// properties.
						repProps = ((BaseRoofWindow)repEle).Properties.GetTypedObject(typeof(TimberReplacementProperties)) as TimberReplacementProperties;
					}
					else
					{
						IBasePropertiesEnumerator iPropEnum = repEle.Properties.GetEnumerator();
						while (iPropEnum.MoveNext())
						{
							TimberReplacementProperties ite = iPropEnum.Current as TimberReplacementProperties;
							if (ite != null)
							{
								// Find us the rafter or Tie Piece Props 
								if( IsTiePieceTrimmer) 
								{
									if( ite.Type == eReplacementTypes.TiePiece	) 
									{
										repProps = ite;
										break;
									}
								}
								else 
								{
									if( ite.Type == eReplacementTypes.Rafter ) 
									{
										repProps = ite;
										break;
									} else if ( ite.Type == eReplacementTypes.None )
									{
										repProps = ite;
										break;
									} else if ( ite.Type == eReplacementTypes.TiePiece )
									{
										repProps = ite;
										break;
									}
								}
							}
						}
					}
					if (repProps != null)
					{
						// The location is read via BeamProperties.Bough, whereas
						// PROCESS_GEO_MANUEL_FLAG_CHECKING reads this.Bough.
						NcAttribute ncAttr = this.BeamProperties.Bough.Attributes.Find("Locations");
						if (ncAttr != null)
						{
							/// Based on the location type
							if (ncAttr.mVal == "Rgt")
							{
								repProps.GeometricManuelTop = mutated;
							}
							else if (ncAttr.mVal == "Btm")
							{
								repProps.GeometricManuelLft = mutated;
							}
							else if (ncAttr.mVal == "Lft")
							{
								repProps.GeometricManuelRgt = mutated;
							}
							else if (ncAttr.mVal == "Top")
							{
								repProps.GeometricManuelBtm = mutated;
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				// Any failure is only logged with its stack trace; the replacement may then be
				// partly updated.
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}
		/// <summary>
		/// Public wrapper over HasReferenceTo, so other code can test whether this trimmer points
		/// at a given replacement element.
		/// </summary>
		public bool HasReferenceToReplacement(AECElement repEle)
		{
			return HasReferenceTo(repEle);
		}


		/// <summary>
		/// Update element
		/// </summary>
		/// <param name="eventArgs"></param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			try
			{
				// The base update runs first; the flag handling below reacts only to node-element
				// senders.
				base.UpdateModified(eventArgs);

				if (eventArgs.Sender is AECNcNodeElement)
				{
					BaseObjectEventDescription desc = eventArgs.Description;
					switch (desc)
					{
						// RoofWindow
						case BaseObjectEventDescription.ElementDataChanged:
						// A removal is handled like a data change, so the referenced openings are
						// re-flagged.
						case BaseObjectEventDescription.Removing: // If removed then again the supporter bought back so should be shelable.
							#region CASE ROOF WINDOW
							// Shall be updated at any time for tiere piece selection or whatever feasible way.
							BaseRoofShape bRS = this.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
							if (bRS != null)
							{
								BaseObjectCollList iRoofWinList = bRS.FindChildren(typeof(BaseRoofWindow), false);
								if (iRoofWinList != null && iRoofWinList.Count > 0)
								{
									IIBaseObjectEnumerator iRoofWindowEnum = iRoofWinList.GetEnumerator();
									while (iRoofWindowEnum.MoveNext())
									{
										BaseRoofWindow iRF = (BaseRoofWindow)iRoofWindowEnum.Current;
										// Each referenced window with replacement properties
										// triggers SetGeometricMutatedFlag(true). That call
										// resolves its own target through GET_REP_ELM rather than
										// using iRF.
										if (this.HasReferenceTo(iRF))
										{
											TimberReplacementProperties repProps = iRF.Properties.GetTypedObject(typeof(TimberReplacementProperties)) as TimberReplacementProperties;
											if (repProps != null)
											{
												this.SetGeometricMutatedFlag(true);
												System.Diagnostics.Trace.WriteLine("PROCESS_GEO_MANUEL_FLAG_CHECKING BASEROOFWINDOW");
											}
										}
									}
								}

								// Potential Chimney
								BaseObjectCollList chimList = null;
								// CollectChimneys fills the list by reference; a null or empty
								// result skips the chimney pass.
								bRS.CollectChimneys(ref chimList);
								if (chimList != null && chimList.Count > 0)
								{
									IIBaseObjectEnumerator iChimEnum = chimList.GetEnumerator();
									while (iChimEnum.MoveNext())
									{
										BaseChimney iChim = (BaseChimney)iChimEnum.Current;
										if (this.HasReferenceTo(iChim))
										{
											TimberReplacementProperties repProps = null;
											IBasePropertiesEnumerator iPropEnum = iChim.Properties.GetEnumerator();
											while (iPropEnum.MoveNext())
											{
												TimberReplacementProperties ite = iPropEnum.Current as TimberReplacementProperties;
												if (ite != null)
												{
													if( IsTiePieceTrimmer ) 
													{
														if( ite.Type ==  eReplacementTypes.TiePiece		) 
														{
															repProps = ite;
															break;
														}
														// For a tie-piece trimmer non-TiePiece entries are
														// skipped, so a Rafter entry never matches it.
														continue;
													}
													if( ite.Type == eReplacementTypes.Rafter  ) 
													{
														repProps = ite;
														break;
													}
												}
											}

											if (repProps != null)
											{
												this.SetGeometricMutatedFlag(true);
												System.Diagnostics.Trace.WriteLine("PROCESS_GEO_MANUEL_FLAG_CHECKING BASECHIMNEY");
											}
										}
									}
								}
							}
							#endregion
							break;
					}
				}
			}
			catch (Exception e)
			{
				// Exceptions from the base update or the scans are only logged, so UpdateModified
				// never throws to its caller.
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// The roof edge the joint runs along resolves to the joint's node, as a valley board's
		/// edges resolve to the board's.
		/// </summary>
		internal void CreateTrimmerGeometry(GarmeZo.GarmeZoEdge edge)
		{
			// A null edge or an edge without Info is ignored.
			if (edge != null && edge.Info != null)
			{
				edge.Info.NcComponent = this.Bough;
			}
		}

		/// <summary>
		/// Add element
		/// </summary>
		/// <param name="element"></param>
		internal void ADD_ASOC_REF_ELE(AECElement element)
		{
			try
			{
				// Removing first keeps the same element from being referenced twice when it is
				// added again.
				if (this.HasReferenceTo(element) == true)
				{
					this.RemoveReferenceTo(element);				
				}
				this.AddReferenceTo(element);
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Find Element
		/// </summary>
		/// <returns></returns>
		internal AECElement GET_REP_ELM()
		{
			try
			{
				// Without a BaseRoofShape parent there is nothing to search, and null is returned.
				BaseRoofShape bRS = this.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
				if (bRS != null)
				{
					// Referenced Guids are tried in order, and the first one that resolves wins.
					// Each is looked up in the roof shape's chimney list first, then among its
					// direct children.
					foreach (Guid iGuid in this.ReferencedGuids)
					{
						AECElement iEle = bRS.chimneyList.GetByKey(iGuid) as AECElement;
						if (iEle != null)
						{
							return iEle;
						}

						foreach (AECElement child in bRS.Children)
						{
							Guid guid = child.ObjectGuid;
							if (guid.Equals(iGuid))
								return child;
						}
					}
				}
				return null;
			}
			catch (Exception e)
			{
				// Errors are logged without an owning object, and the caller receives null as if
				// nothing were found.
				Logging.Log(null, e.StackTrace, LoggingType.Error);
				return null;
			}

		}

		/// <summary>
		/// Default properties 
		/// </summary>
		/// <param name="L"></param>
		/// <param name="M"></param>
		/// <returns></returns>
		internal static BaseNcBeamProperties GetDefaultProperties(
			AECElement L,
			eTrimmerLocation M )
		{
			BaseNcBeamProperties defaultProps = null;
			try
			{
				if (L != null)
				{
					// Each location case only writes a trace line and leaves defaultProps null, so
					// the result comes from the shared cache below.
					switch (M)
					{
						case eTrimmerLocation.left:
                            {
								Trace.WriteLine("Location DefaultProps : BeamTrimmerJoint : GetDefaultProperties()");
                            }
							break;
						
						case eTrimmerLocation.right:
							{
								Trace.WriteLine("Location DefaultProps : BeamTrimmerJoint : GetDefaultProperties()");
							}
							break;

						case eTrimmerLocation.top:
							{
								Trace.WriteLine("Location DefaultProps : BeamTrimmerJoint : GetDefaultProperties()");
							}
							break;

						case eTrimmerLocation.bottom:
							{
								Trace.WriteLine("Location DefaultProps : BeamTrimmerJoint : GetDefaultProperties()");
							}
							break;
                    }
                }

				if (defaultProps == null)
				{
					if (trimmerDefaultBeamProps == null)
					{
						// Find global properties
						trimmerDefaultBeamProps = (BaseNcBeamProperties)Application.BaseProps.FindBaseProperties(typeof(BaseNcBeamProperties),
							(int)BaseProperties.ePropsType.PropsGlobal);
						if (trimmerDefaultBeamProps == null)
						{
							trimmerDefaultBeamProps = new BaseNcBeamProperties(typeof(BeamTrimmerJoint), eNcBeamTypes.FreeTimber, true);
						}
					}
					defaultProps = trimmerDefaultBeamProps;
				}
				return defaultProps;
			}
			catch (Exception e)
			{
				Logging.Log(null, e.StackTrace, LoggingType.Error);
				// On failure a fresh, uncached FreeTimber property set is returned instead of
				// null.
				return new BaseNcBeamProperties(typeof(BeamTrimmerJoint), eNcBeamTypes.FreeTimber, true);
			}
		}

		#region  IModeller

		#region Ncbeam 
		/// <summary>
		/// Drawing type
		/// </summary>
		public override eBeamDrawingType BeamDrawingType
		{
			// Tells the drawing code to render this beam as a trimmer joint.
			get { return eBeamDrawingType.eBeamTrimmerJoint; }
		}

		/// <summary>
		/// Height
		/// </summary>
		public override double CrossSectionHeight
		{
			// The cross-section comes directly from BeamProperties, so changing the properties
			// changes the modelled height and width.
			get { return BeamProperties.Height; }
		}

		/// <summary>
		/// Width
		/// </summary>
		public override double CrossSectionWidth
		{
			get { return BeamProperties.Width; }
		}

		/// <summary>
		/// texture
		/// </summary>
		public override Transform3D TextureTransform
		{
			get
			{
				// The texture transform is likewise taken from BeamProperties rather than stored
				// on the beam.
				return BeamProperties.TextureTransform;
			}
		}
		#endregion
		#endregion
    }
}
