/*
 * Abstract property base for roof sub-elements that adds no values of its own and only chains
 * cloning, serialization and dialog-data copying to ComponentBaseProperties. Both copy directions
 * check the argument's type before the base copy and then hand off to a shared static helper.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyMath;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.CyAEC;
using Brivelin.MeltaBex.Public;

using Brivelin.CyGUI.Base;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.PrilaZo;

using Brivelin.AECPlus.Elements.Common;

namespace Brivelin.AECPlus.Elements.Roof
{ 
	[Serializable]
	public abstract class AECRoofPartialProperties : ComponentBaseProperties 
	{	
		public abstract override object Clone();
		
		#region ctor/dtor

		/// <summary>
		/// When createDefaultMaterials is true, default materials are created after the base
		/// constructor has set the object type and subtype.
		/// </summary>
		public AECRoofPartialProperties( Type baseObjectType, int subType, bool createDefaultMaterials ) 
			: base(baseObjectType, subType )
		{
			if( createDefaultMaterials )
				CreateDefaultMaterials();
		}

		// Copy Constuctor
		public AECRoofPartialProperties(AECRoofPartialProperties source) : base(source)
		{
			// Copies through the virtual CopyValuesFrom, so a subclass override runs and its
			// fields are copied too.
			this.CopyValuesFrom(source);
		}

		// Used for deserialization
		protected AECRoofPartialProperties(SerializationInfo info, StreamingContext context) :
			base(info, context)
		{
		}

		#endregion

		#region operations

		/// <summary>
		/// Adds nothing beyond the base data, matching the deserialization constructor.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);				
		}
	
		#endregion

		#region private helper

		private static void OnCopyValuesTo(AECRoofPartialProperties dlgDataL, 
											 AECRoofPartialProperties dlgDataC)
		{
			if(dlgDataL == null || dlgDataC == null)
				return;
		}

		#endregion

		#region inherited methods

		/// <summary>
		/// A null destination throws, copying to itself is a no-op, and a destination that is not
		/// roof partial properties throws a type mismatch before the base copy runs, so a failed
		/// check leaves the destination unchanged.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if(destination == null)	
				throw new BaseArgumentNullException("destination");
			if(destination == this)
				return;
			
			AECRoofPartialProperties castedDestination = destination as AECRoofPartialProperties;
			if (castedDestination == null)
				throw new BaseArgumentException("Type mismatch.", "destination");
		
			base.CopyValuesTo(destination);
			OnCopyValuesTo(castedDestination, this);
		}

		/// <summary>
		/// Mirrors CopyValuesTo with the roles swapped: the helper's first argument is always the
		/// object that receives the values.
		/// </summary>
		public override void CopyValuesFrom(CyDialogData source)
		{
			if(source == null)	
				throw new BaseArgumentNullException("source");
			if(source == this)
				return;

			AECRoofPartialProperties castedSource = source as AECRoofPartialProperties;
			if (castedSource == null)
				throw new BaseArgumentException("Type mismatch.", "source");
	
			base.CopyValuesFrom(source);
			OnCopyValuesTo(this, castedSource);
		}

		#endregion
	}
}
