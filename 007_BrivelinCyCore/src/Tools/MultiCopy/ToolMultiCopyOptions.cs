/*
 * Holds the settings of a multi-copy: copy count, start distance and its step, clearance flag,
 * plane, direction and angle step, optional user plane, normal and dimensions, and a permission
 * mask. The copy constructor, Clone, CopyValuesTo and CopyValuesFrom all end in CopyFieldsTo, so a
 * field added to the class must be added there to survive copying. ApplyPermissions should run
 * after Permissions changes: it moves the direction and plane to an allowed value and clears the
 * angle step when that is not allowed. Angle turns the direction choice into radians.
 */
using System;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using PlaneType = Brivelin.CyMath.Util.PlaneType;

namespace Brivelin.CyCore.Tools.MultiCopy
{
	/// <summary>
	/// Options for the ToolMultiCopy.
	/// </summary>
	/// <remarks>
	/// Holds options for the ToolMultiCopy. Options that can be selected
	/// in the ToolMultiCopyOptionsControl are stored here. For interchanging data
	/// this class supports ICopyable and ICloneable.
	/// </remarks>
	public class ToolMultiCopyOptions : ICloneable, ICopyable<ToolMultiCopyOptions>
	{
			// Constants

		public const MultiCopyPermissionFlags permissionsDefault =
			  MultiCopyPermissionFlags.PlaneXY
			| MultiCopyPermissionFlags.PlaneXZ
			| MultiCopyPermissionFlags.PlaneYZ
			| MultiCopyPermissionFlags.Direction0
			| MultiCopyPermissionFlags.Direction90
			| MultiCopyPermissionFlags.Direction180
			| MultiCopyPermissionFlags.Direction270
			| MultiCopyPermissionFlags.DirectionAngle
			| MultiCopyPermissionFlags.DirectionIncreaseAngle;

		/// <summary>
		/// Differs from permissionsDefault only by adding PlaneSelf, so the default mask does not
		/// allow PlaneSelf.
		/// </summary>
		public const MultiCopyPermissionFlags permissionsAll =
			  MultiCopyPermissionFlags.PlaneXY
			| MultiCopyPermissionFlags.PlaneXZ
			| MultiCopyPermissionFlags.PlaneYZ
			| MultiCopyPermissionFlags.PlaneSelf
			| MultiCopyPermissionFlags.Direction0
			| MultiCopyPermissionFlags.Direction90
			| MultiCopyPermissionFlags.Direction180
			| MultiCopyPermissionFlags.Direction270
			| MultiCopyPermissionFlags.DirectionAngle
			| MultiCopyPermissionFlags.DirectionIncreaseAngle;


			// Fields

		/// <summary>
		/// The permissions set for this Tool.
		/// </summary>
		private MultiCopyPermissionFlags	permissions
				= permissionsDefault;

		private int							p_numberOfCopies
				= 1;
				
		private double						p_distance
				= 1.0;
		
		private bool						p_useClearance
				= false;
		
		private double						p_increaseDistance
				= 0.0;

		private PlaneType					p_plane
				= PlaneType.PlaneXY;

		/// <summary>
		/// The three user fields may stay null; CopyFieldsTo handles null on either side.
		/// </summary>
		private Plane						p_userPlane
				= null;
				
		private Vector3						p_userNormal
				= null;

		private Vector3						p_userDimensions
				= null;

		private MultiCopyDirectionType		p_directionType
				= MultiCopyDirectionType.Direction0; // Actual translation direction

		private double						p_directionAngle
				= 0.0; // Actual translation direction
				
		private double						p_increaseAngle
				= 0.0;
				

			// Constructors

		public ToolMultiCopyOptions ()
		{
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="srcProfile">The profile the data of which should be copied to construct this new one</param>
		public ToolMultiCopyOptions ( ToolMultiCopyOptions srcProfile )
		{
			// A null source throws instead of giving default values.
			if ( srcProfile == null )
				throw new BaseArgumentNullException ( "srcProfile" );

			srcProfile.CopyFieldsTo ( this );
		}


			// ICloneable members

		public virtual object Clone()
		{
			// Goes through the copy constructor, so the user plane, normal and dimensions in the
			// clone are new objects built from this one's values, not the same references.
			return new ToolMultiCopyOptions ( this );
		}


			// Properties

		public MultiCopyPermissionFlags Permissions {
			get { return permissions; }
			set { permissions = value; }
			}
			
		public int NumberOfCopies {
			get { return p_numberOfCopies; }
			set { p_numberOfCopies = value; }
			}
			
		public double Distance {
			get { return p_distance; }
			set { p_distance = value; }
			}
			
		public bool UseClearance {
			get { return p_useClearance; }
			set { p_useClearance = value; }
			}
			
		public double IncreaseDistance {
			get { return p_increaseDistance; }
			set { p_increaseDistance = value; }
			}
		
		public PlaneType Plane {
			get { return p_plane; }
			set { p_plane = value; }
			}

		public Plane UserPlane {
			get { return p_userPlane; }
			set { p_userPlane = value; }
			}
		
		public Vector3 UserNormal {
			get { return p_userNormal; }
			set { p_userNormal = value; }
			}
		
		public Vector3 UserDimensions {
			get { return p_userDimensions; }
			set { p_userDimensions = value; }
			}


		public MultiCopyDirectionType Direction {
			get { return p_directionType; }
			set { p_directionType = value; }
			}
			
		/// <summary>
		/// Fixed directions give 0, π/2, π and 1.5π radians; DirectionAngle and any undefined value
		/// give UserAngle. Setting UserAngle has no effect on Angle unless Direction is
		/// DirectionAngle.
		/// </summary>
		public double Angle { // Actual translation angle
			get {

				switch ( p_directionType )
					{
					case MultiCopyDirectionType.Direction0:
						return 0;

					case MultiCopyDirectionType.Direction90:
						return Math.PI / 2.0;
						
					case MultiCopyDirectionType.Direction180:
						return Math.PI;

					case MultiCopyDirectionType.Direction270:
						return Math.PI * 1.5;
						
					case MultiCopyDirectionType.DirectionAngle:
					default:
						return p_directionAngle;
					}

				}
			}
			
		public double UserAngle {
			get { return p_directionAngle; }
			set { p_directionAngle = value; }
			}
			
			
		public double IncreaseAngle {
			get { return p_increaseAngle; }
			set { p_increaseAngle = value; }
			}


			// Methods

		public virtual void CopyValuesTo ( ToolMultiCopyOptions destination )
		{
			// Null is rejected before the self-check, so copying to null throws even where copying
			// to itself would not.
			if ( destination == null )
				throw new BaseArgumentNullException ( "destination" );

			if ( destination == this )
				return;

			// Delegates to the destination's CopyValuesFrom, so a subclass override on the
			// destination side decides how the copy is taken.
			destination.CopyValuesFrom ( this );
		}

		public virtual void CopyValuesFrom ( ToolMultiCopyOptions source )
		{
			if ( source == null )
				throw new BaseArgumentNullException ( "source" );

			// Copying from itself returns without touching any field.
			if ( source == this )
				return;

			source.CopyFieldsTo ( this );
		}
		
		
		/// <summary>
		/// Leaves settings that are allowed unchanged; only a direction or plane whose permission
		/// flag is missing is moved on.
		/// </summary>
		public void ApplyPermissions ()
		{
			bool	state;
			int		count;				
			
				// Update direction type
			state = true;
			count = 0;
			// Each pass tests whether the current direction's flag is set; if not, the direction
			// moves to the next enum value and the test repeats. The count bound means that if no
			// direction flag is set at all, the loop stops after ten passes and keeps whatever
			// value it reached.
			while ( state && count < 10  ) // security in case someone set up harmoused flags
				{
				count ++;
				
				switch ( p_directionType )
					{
					case MultiCopyDirectionType.Direction0:
						state = ! ( ( permissions & MultiCopyPermissionFlags.Direction0 ) == MultiCopyPermissionFlags.Direction0 );
						break;

					case MultiCopyDirectionType.Direction90:
						state = ! ( ( permissions & MultiCopyPermissionFlags.Direction90 ) == MultiCopyPermissionFlags.Direction90 );
						break;
						
					case MultiCopyDirectionType.Direction180:
						state = ! ( ( permissions & MultiCopyPermissionFlags.Direction180 ) == MultiCopyPermissionFlags.Direction180 );
						break;

					case MultiCopyDirectionType.Direction270:
						state = ! ( ( permissions & MultiCopyPermissionFlags.Direction270 ) == MultiCopyPermissionFlags.Direction270 );
						break;
						
					case MultiCopyDirectionType.DirectionAngle:
					default:
						state = ! ( ( permissions & MultiCopyPermissionFlags.DirectionAngle ) == MultiCopyPermissionFlags.DirectionAngle );
						break;
					}
					
				if ( state )
					{
					// Moving on relies on the numeric order of MultiCopyDirectionType; stepping
					// past the last defined value wraps to Direction0.
					p_directionType ++;
					if ( ! Enum.IsDefined ( typeof ( MultiCopyDirectionType ), p_directionType ) )
						p_directionType = MultiCopyDirectionType.Direction0;
					}
				}

				// Update plane type
			state = true;
			count = 0;
			while ( state && count < 10 ) // security in case someone set up harmoused flags
				{
				count ++;
				
				// An undefined plane value is tested against the PlaneXY flag through the default
				// branch.
				switch ( p_plane )
					{
					case PlaneType.PlaneXY:
					default:
						state = ! ( ( permissions & MultiCopyPermissionFlags.PlaneXY ) == MultiCopyPermissionFlags.PlaneXY );
						break;

					case PlaneType.PlaneXZ:
						state = ! ( ( permissions & MultiCopyPermissionFlags.PlaneXZ ) == MultiCopyPermissionFlags.PlaneXZ );
						break;
						
					case PlaneType.PlaneYZ:
						state = ! ( ( permissions & MultiCopyPermissionFlags.PlaneYZ ) == MultiCopyPermissionFlags.PlaneYZ );
						break;

					case PlaneType.PlaneSelf:
						state = ! ( ( permissions & MultiCopyPermissionFlags.PlaneSelf ) == MultiCopyPermissionFlags.PlaneSelf );
						break;
					}
					
				if ( state )
					{
					// Same wrapping as for direction, back to PlaneXY. With permissionsDefault, a
					// plane of PlaneSelf fails the test and is moved to the next defined value.
					p_plane ++;
					if ( ! Enum.IsDefined ( typeof ( PlaneType ), p_plane ) )
						p_plane = PlaneType.PlaneXY;
					}
				}

				// Update IncreaseAngle
			if ( ( permissions & MultiCopyPermissionFlags.DirectionIncreaseAngle ) != MultiCopyPermissionFlags.DirectionIncreaseAngle )
				p_increaseAngle = 0.0;

			}

		/// <summary>
		/// Private, but it can write another instance's private fields because both are of this
		/// class. Value fields are assigned directly, and the permission mask is copied along with
		/// them.
		/// </summary>
		private void CopyFieldsTo ( ToolMultiCopyOptions destination )
		{
			destination.permissions = permissions;
			destination.p_numberOfCopies = p_numberOfCopies;
			destination.p_distance = p_distance;
			destination.p_useClearance = p_useClearance;
			destination.p_increaseDistance = p_increaseDistance;
			destination.p_plane = p_plane;
			destination.p_directionType = p_directionType;
			destination.p_directionAngle = p_directionAngle;
			destination.p_increaseAngle = p_increaseAngle;

			// Three cases for each reference field: a null source clears the destination, a null
			// destination gets a new object built from the source, and otherwise the destination's
			// existing object has its values overwritten in place. In the last case anything
			// already holding that object sees the new values.
			if ( p_userPlane == null )
				destination.p_userPlane = null;
			else if ( destination.p_userPlane == null )
				destination.p_userPlane = new Plane ( p_userPlane );
			else
				destination.p_userPlane.CopyValuesFrom ( p_userPlane );

			// Same three cases for the user normal.
			if ( p_userNormal == null )
				destination.p_userNormal = null;
			else if ( destination.p_userNormal == null )
				destination.p_userNormal = new Vector3 ( p_userNormal );
			else
				destination.p_userNormal.CopyValuesFrom ( p_userNormal );

			// Same three cases for the user dimensions.
			if ( p_userDimensions == null )
				destination.p_userDimensions = null;
			else if ( destination.p_userDimensions == null )
				destination.p_userDimensions = new Vector3 ( p_userDimensions );
			else
				destination.p_userDimensions.CopyValuesFrom ( p_userDimensions );
		}
	}
}
