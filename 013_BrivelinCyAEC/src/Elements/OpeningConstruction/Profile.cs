using System;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;

using Brivelin.CyAEC.Elements.OpeningConstruction;


namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// Class to encapsulate a construction profile which is used
	/// by various classes in this namespace.
	/// </summary>
	[Serializable]
	public class Profile : ICloneable, 
												 ISerializable,
												 ICopyable<Profile>
	{
    #region Fields Of Profile
    /// <summary>
    /// Only name (ignoring case), width and depth count for equality; the material indices are
    /// copied and serialized but never compared.
    /// </summary>
    private string			name;
		private double			width;
		private double			depth;
		private int				  matIndexInside;
		private int				  matIndexOutside;

    #endregion

    #region Constructors and Destructors

    /// <summary>
    /// Constructor of the Profile class
    /// </summary>
    public Profile()
		{
			name			    = string.Empty;
			// Default section, in meters: 0.08 wide and 0.06 deep.
			width			    = 0.08;
			depth			    = 0.06;
			matIndexInside	= 0;
			matIndexOutside	= 0;
		}

    /// <summary>
    /// Constructor which creates a duplicate of a given profile.
    /// </summary>
    /// <param name="srcProfile">The source profile to duplicate.</param>
    public Profile(Profile srcProfile)
    {
      // Param check
      if ((object)srcProfile == null)
        throw new BaseArgumentNullException("srcProfile");

      // Duplicate.
      srcProfile.AssignValuesTo(this);
    }

    /// <summary>
    /// Deserialization constructor.
    /// </summary>
    /// <param name="info">The SerializationInfo object holding the serialized data.</param>
    /// <param name="context">The StreamingContext object describing the serialization source.</param>
    protected Profile(SerializationInfo info, StreamingContext context)
    {
      name = info.GetString("name");
      width = info.GetDouble("width");
      depth = info.GetDouble("depth");
      matIndexInside = info.GetInt32("matIndexInside");
      matIndexOutside = info.GetInt32("matIndexOutside");
    }

    #endregion

    #region Methods

    //--------------------------------------------
    //
    // ICloneable members
    //
    /// <summary>
    /// ICloneable.Clone implementation.
    /// </summary>
    /// <returns>A clone of the current object.</returns>
    public virtual object Clone()
    {
      return new Profile(this);
    }

    /// <summary>
    /// ISerializable.GetObjectData implementation.
    /// </summary>
    /// <param name="info">The SerializationInfo object that's going to be filled.</param>
    /// <param name="context">The StreamingContext object describing the serialization target.</param>
    [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter = true)]
    public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue("name", name);
      info.AddValue("width", width);
      info.AddValue("depth", depth);
      info.AddValue("matIndexInside", matIndexInside);
      info.AddValue("matIndexOutside", matIndexOutside);
    }

    //--------------------------------------------
    //
    // ICopyable<Profile> members
    //
    /// <summary>
    /// Copies all values from the current instance to an existing destination object.
    /// </summary>
    /// <param name="destination">The destination for the value copy.</param>
    public virtual void CopyValuesTo(Profile destination)
    {
      // Param check
      if ((object)destination == null)
        throw new BaseArgumentNullException("destination");

      // Don't operate on ourselves.
      if ((object)destination == (object)this)
        return;

      // Delegate the work to the destination object.
      destination.CopyValuesFrom(this);
    }

    /// <summary>
    /// Copies all values from an existing source object to the current instance.
    /// </summary>
    /// <param name="source">The source to copy the values from.</param>
    public virtual void CopyValuesFrom(Profile source)
    {
      // Param check
      if ((object)source == null)
        throw new BaseArgumentNullException("source");

      // If source is this, we're done.
      if ((object)source == (object)this)
        return;

      // Do the work here.
      source.AssignValuesTo(this);
    }


    #endregion

    #region Methods Of Profile

    /// <summary>
    /// Gets or sets a value indicating the name of this profile.
    /// </summary>
    public string Name
		{
			get {return name;}
			set {name = value;}
		}

		/// <summary>
		/// Gets or sets a value indicating the width in meters of this profile.
		/// </summary>
		public double Width
		{
			get	{return width;}
			set	{width = value;}
		}

		/// <summary>
		/// Gets or sets a value indicating the depth (height) in meters of this profile.
		/// </summary>
		public double Depth
		{
			get	{return depth;}
			set	{depth = value;}
		}

		/// <summary>
		/// Gets or sets a value indicating the index of profile. If the indices for outside and inside differ, -1 will be returned.
		/// </summary>
		public int MaterialIndex
		{
			// Returns -1 when the inside and outside materials differ, so -1 here means mixed, not
			// a material index; setting it assigns both sides.
			get {return matIndexInside == matIndexOutside ? matIndexOutside : -1;}
			set	{matIndexInside = value;
					  matIndexOutside = value;}
		}

		/// <summary>
		/// Gets or sets a value indicating the index of profile for inside bounds
		/// </summary>
		public int MaterialIndexInside
		{
			get {return matIndexInside;}
			set {matIndexInside = value;}
		}

		/// <summary>
		/// Gets or sets a value indicating the index of profile for outside bounds
		/// </summary>
		public int MaterialIndexOutside
		{
			get {return matIndexOutside;}
			set {matIndexOutside = value;}
		}

    /// <summary>
    /// Compares on profiles for equality.
    /// </summary>
    /// <param name="profile1">The first profile to compare.</param>
    /// <param name="profile2">The second profile to compare.</param>
    /// <returns>True, if the profiles are equal. Otherwise False.</returns>
    public static bool operator==(Profile profile1, Profile profile2)
		{
			// Casts to object are needed here and in the other checks, since == on Profile would
			// call this operator again and recurse.
			if (object.ReferenceEquals(profile1, profile2))
				return true;

			if ((object)profile1 == null || (object)profile2 == null)
				return false;


			bool result = profile1.Equals(profile2);
			return result;
		}

		/// <summary>
		/// Compares on profiles for inequality.
		/// </summary>
		/// <param name="profile1">The first profile to compare.</param>
		/// <param name="profile2">The second profile to compare.</param>
		/// <returns>True, if the profiles are not equal. Otherwise False.</returns>
		public static bool operator!=(Profile profile1, Profile profile2)
		{
			return !(profile1 == profile2);
		}

    /// <summary>
    /// Compares the current object to an object of similar type.
    /// </summary>
    /// <param name="obj">The profile to compare to.</param>
    /// <returns>True, if profiles are equal. Otherwise False.</returns>
    public override bool Equals(object obj)
		{
			if (object.ReferenceEquals(obj, this))
				return true;

			if (obj == null)
				return false;


			Profile rhs = obj as Profile;


			// Empty nodes couldn't be compared.
			if ((object)rhs == null)
				return false;


			// Names compare ignoring case and sizes within NearEqual tolerance; values that are
			// near equal can still have different hash codes.
			return string.Compare(name, rhs.name, true) == 0
							&& Util.NearEqual(width, rhs.width)
							&& Util.NearEqual(depth, rhs.depth);
		}


		/// <summary>
		/// Gets this profiles hashcode.
		/// </summary>
		/// <returns>Returns this profiles hashcode.</returns>
		public override int GetHashCode()
		{
			// Throws if name is null; the constructors set it to empty or a copied value, but the
			// Name setter accepts null.
			return   StringComparer.CurrentCultureIgnoreCase.GetHashCode(name)
						 ^ width.GetHashCode()
						 ^ depth.GetHashCode();
		}

		private void AssignValuesTo(Profile target)
		{
			target.name			= name;
			target.width			= width;
			target.depth			= depth;
			target.matIndexInside	= matIndexInside;
			target.matIndexOutside	= matIndexOutside;
		}

    #endregion
	}
}
