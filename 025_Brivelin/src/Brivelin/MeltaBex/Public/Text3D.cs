using System;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// Represents text in 3D space.
	/// </summary>
    /// <remarks>The current implementation does not use the <see cref="Color"/> and <see cref="HeightPixel"/>
    /// properties.</remarks>
	public class Text3D : ICloneable
	{
		/// <summary>
		/// Constructs a new Text3D instance.
		/// </summary>
		public Text3D()
		{
            // Color starts as null, so CopyValuesFrom and any reader of it must treat a missing
            // color as valid.
            this.Color = null;
		}

		#region Properties

		/// <summary>
		/// The 3D position of the text.
		/// </summary>
		public Vector3 Position1 = new Vector3();
        
		/// <summary>
		/// The string of text to be displayed.
		/// </summary>
		public string Label = A.LN.L(240874);

        /// <summary>
        /// The color of the text.
        /// </summary>
        public Color4 Color;

        /// <summary>
        /// The height of the text displayed, in pixels.
        /// </summary>
        public int HeightPixel = 24;

        /// <summary>
        /// The node on which the <see cref="Position1"/> is considered to be. On saving a scene, the position will be adjusted relative to this node (if not set to null).
        /// </summary>
        /// <remarks>This property is unused in memory and is only used when saving/loading.</remarks>
        public ISceneNode Node1;

        /// <summary>
        /// Specifies whether the label is selected.
        /// </summary>
        /// <remarks>This property is unused in memory and is only used when saving/loading.</remarks>
        public bool Selected;

		#endregion

		#region Methods

		/// <summary>
		/// Returns a clone of this text.
		/// </summary>
		/// <returns>A clone of this text.</returns>
		public object Clone()
		{						
			// Cloning goes through CopyValuesFrom so a new field only has to be added in one
			// place.
			var t = new Text3D();
			t.CopyValuesFrom(this);
			return t;
		}

		/// <summary>
		/// Copies the values from the specified text to this text.
		/// </summary>
		/// <param name="other">The source text.</param>
        /// <exception cref="BaseArgumentNullException"><paramref name="other"/> is null.</exception>
		public void CopyValuesFrom(Text3D other)
		{
            // Checked first so a null source fails before any field of this text has changed.
            if (other == null) { throw new BaseArgumentNullException(); }

            // Node1 is shared by reference, not copied; both texts then point at the same scene
            // node.
            this.Node1 = other.Node1;
			this.Label = other.Label;
            this.Selected = other.Selected;
			// Position1 is copied into the existing vector rather than reassigned, so the two
			// texts never share a position object.
			this.Position1.CopyValuesFrom(other.Position1);
            // A non-null color gets its own Color4 copy so editing one text's color cannot change
            // the other; a null color stays null.
            if (other.Color != null) { this.Color = new Color4(other.Color); }
            else { this.Color = null; }
			this.HeightPixel = other.HeightPixel;
		}

		/// <summary>
		/// Copies all values from the specified text to this text.
		/// </summary>
        /// <param name="other">The destination text</param>
        /// <exception cref="BaseArgumentNullException"><paramref name="other"/> is null.</exception>
		public void CopyValuesTo(Text3D other)
		{
            // Checked here as well so the argument error names the call the caller made.
            if (other == null) { throw new BaseArgumentNullException(); }

			other.CopyValuesFrom(this);
		}        

		#endregion
	}
}
