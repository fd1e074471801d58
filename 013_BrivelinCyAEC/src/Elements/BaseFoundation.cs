using System;

using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Views;
using Brivelin.CyAEC.Model;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Base element for all foundation elements.
	/// </summary>
	[Serializable]
	public abstract class BaseFoundation : AECElement
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="doc">Document.</param>
		/// <param name="parentNode">Parent node.</param>
		public BaseFoundation(Document doc, IAECModelNode parentNode)
			: base(doc)
		{
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">Source.</param>
		public BaseFoundation(BaseFoundation source)
			: base(source)
		{
		}

		/// <summary>
		/// Constructor used for deserialization.
		/// </summary>
		/// <param name="info">See <see cref="SerializationInfo"/>.</param>
		/// <param name="context">See <see cref="StreamingContext"/>.</param>
		protected BaseFoundation(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// Constructs the solid geometry (obrep, nurb, and boundary representation) of the element.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
		}

		/// <summary>
		/// Returns the serialization data of <container>this</container>.
		/// </summary>
		/// <param name="info">See <see cref="SerializationInfo"/>.</param>
		/// <param name="context">See <see cref="StreamingContext"/>.</param>
		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			// Writes no data of its own, so only the base state is saved; anything added to
			// derived foundations must be saved by the derived class.
			base.GetObjectData( info, context );
		}

		/// <summary>
		/// Called after all objects in the object graph have been deserialized.
		/// </summary>
		/// <param name="sender">Not used.</param>
		public override void OnDeserialization(object sender)
		{
			// No fields of its own to restore; derived classes that do post-load fixups must still
			// call this so the base can finish first.
			base.OnDeserialization( sender );
		}
	}
}
