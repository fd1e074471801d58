using System;

using Brivelin.CyCore;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

using System.Runtime.Serialization;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Abstract base class for CyAEC properties.
	/// </summary>
	public abstract class AECProperties : BaseProperties
	{
		/// <summary>
		/// Material list.
		/// </summary>
		protected AECMaterialList materials;

		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public AECProperties( Type baseObjectType, int subType )
			: base( baseObjectType, subType )
		{
			// The list rejects duplicate entries, so each material appears at most once per
			// properties object.
			materials = new AECMaterialList();
      materials.IsUnique = true;
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		public AECProperties( AECProperties source )
			: base( source )
		{
			// The copied list is owned by this object; uniqueness is set again because the copy is
			// not relied on to carry the flag.
			materials = source.materials.Copy();
      materials.IsUnique = true;
		}

		/// <summary>
		/// Constructor initializing from serialization data.
		/// </summary>
		protected AECProperties( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
			// Restores the list saved under the same "mat" key in GetObjectData; the uniqueness
			// flag is not set here.
			materials = (AECMaterialList)info.GetValue( "mat", typeof( AECMaterialList ) );
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Get material list.
		/// </summary>
		public AECMaterialList Materials
		{
			get
			{
				return this.materials;
			}
		}

		/// <summary>
		/// Get texture transform list.
		/// </summary>
		public virtual Brivelin.CyMath.Collections.Transform3DList TextureTransformList
		{
			get
			{
				return null;
			}
		}

		#endregion

		#region Public methods

		/// <summary>
		/// Create default materials.
		/// </summary>
		public virtual void CreateDefaultMaterials()
		{
		}

		/// <summary>
		/// Dispose and clear visualization materials.
		/// </summary>
		public virtual void DisposeAndClearMaterials()
		{
			// An empty list needs neither disposal nor clearing.
			if( this.materials.Count > 0 )
			{
        // Visualization resources are released before the entries are removed, while the materials
        // are still reachable.
        this.materials.DisposeVisuMaterials();
        this.materials.Clear();
			}
		}

		#endregion

    #region Overrides - CyCore.BaseProperties

    /// <summary>
    /// Copy values to destination.
    /// </summary>
    /// <param name="destination">Copy destination</param>
    public override void CopyValuesTo( CyDialogData destination )
    {
      if( destination == null )
      {
        throw new BaseArgumentNullException( "destination" );
      }
      // Copying onto itself would be a no-op, so it returns early.
      if( (object)destination == (object)this )
      {
        return;
      }

      AECProperties dest = destination as AECProperties;
      if( dest == null )
      {
        throw new BaseArgumentException( "CopyValuesIncompatibleDataTypes", "destination");
      }

      // Only the material values are copied; the destination keeps its own list instance.
      this.materials.CopyValuesTo( dest.materials );
    }

    /// <summary>
    /// On reconstruct references after clone, undo or deserialization.
    /// </summary>
    public override void OnReconstructReferences()
    {
      // Each material rebuilds its own references after clone, undo or deserialization.
      foreach( AECMaterial m in this.materials )
      {
        m.OnReconstructReferences();
      }
    }

    #endregion

    #region Overrides - Disposable

    bool disposed = false;

    protected override void Dispose( bool disposing )
    {
      try
      {
        this.disposed = true;
      }
      finally
      {
        base.Dispose( disposing );
      }
    }

    #endregion

    #region Overrides - ISerializable

    /// <summary>
    /// Get serialization data.
    /// </summary>
    public override void GetObjectData( SerializationInfo info, StreamingContext context )
    {
      base.GetObjectData( info, context );
      // The key must match the one read by the serialization constructor.
      info.AddValue( "mat", this.materials );
    }

    #endregion
  }
}
