using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;

using Brivelin.CyAEC.Elements.Layer;

namespace Brivelin.CyAEC.Elements.Wall
{
	/// <summary>
	/// This class extends the BaseLayoutProperties.
	/// 
	/// It defines the specific characteristics of wall parameters. 
	/// 
	/// </summary>
	[Serializable]
	public class WallLayoutProperties : BaseLayoutProperties
	{
		#region CONSTRUCTORS

		/// <summary>
		/// Constructor with defaul values.
		/// </summary>
		/// <param name="subType">Initial sub type.</param>
		/// <param name="createDefaultMaterials">True if default materials need to be created.</param>
		public WallLayoutProperties(
			int subType,
			bool createDefaultMaterials) :
			base(
			typeof(BaseWall),
			subType,
			createDefaultMaterials)
		{
		}


		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">The source object to copy from.</param>
		public WallLayoutProperties(WallLayoutProperties source) :
			base(source)
		{
		}

		/// <summary>
		/// Deserialization constructor; it adds no state, so all stored values are restored by the
		/// base class.
		/// </summary>
		protected WallLayoutProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}
		#endregion CONSTRUCTORS

		#region GUI INPUT / OUTPUT
		/// <summary>
		/// Adds dialog page for GUI editor.
		/// </summary>
		/// <param name="args">Arguments.</param>
		/// <returns>Result of adding dialogpage.</returns>
		public override bool AddDialogPages(CyDialogPageArgs args)
		{
			// One args object is shared by both events, so pages added by handlers of the first
			// event are visible to handlers of the second.
			AddDialogPagesEventArgs dialogArgs = new AddDialogPagesEventArgs(args);

			FireAddingDialogPages( dialogArgs );

			FireAddedDialogPages( dialogArgs );

			// Always reports success; whether any page was added depends only on the event
			// handlers.
			return true;
		}
		#endregion GUI INPUT / OUTPUT

		#region ICloneable Members

		public override object Clone()
		{
			return new WallLayoutProperties(this);
		}

		#endregion

		/// <summary>
		/// Overridden only to forward to the base; this class keeps no fields of its own to store.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}
	}
}
