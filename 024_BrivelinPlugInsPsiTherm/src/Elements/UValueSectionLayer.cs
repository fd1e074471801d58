/*
 * One layer pairing an AECMaterial with a thickness. The constructors, Clone and CopyValuesTo give
 * each layer a material object of its own, cloned from the source or overwritten in place.
 * GetObjectData and the protected constructor store both values under the same two keys.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Materials;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	[Serializable]
	public class UValueSectionLayer : ICopyable<UValueSectionLayer>, ICloneable, ISerializable
	{
		#region members
		
		private AECMaterial material;
		/// <summary>
		/// 0.3 applies to the parameterless constructor; the other constructors overwrite it.
		/// </summary>
		private double thickness = 0.3;
		
		#endregion
		
		#region constructor
		
		public UValueSectionLayer()
		{
		}
		
		public UValueSectionLayer(AECMaterial material, double thickness)
		{
			// The material is cloned so the layer does not share the caller's object; a null
			// material throws here.
			this.material = material.Clone() as AECMaterial;
			this.thickness = thickness;
		}
		
		public UValueSectionLayer(UValueSectionLayer source)
		{
			source.CopyValuesTo(this);
		}
		
		protected UValueSectionLayer(SerializationInfo info, StreamingContext context)
		{
			// Both keys are read without a guard, so a stream missing either one makes
			// deserialization throw.
			this.material = (AECMaterial)info.GetValue("material", typeof(AECMaterial));
			this.thickness = (double)info.GetValue("thickness", typeof(double));
		}
		
		#endregion
		
		#region properties
		
		public AECMaterial Material
		{
			get { return material; }
		}
		
		public double Thickness
		{
			get { return thickness; }
			set
			{
				thickness = value;
			}
		}
		
		#endregion
		
		#region ISerializable Member
		
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("material", this.material);
			info.AddValue("thickness", this.thickness);
		}
		
		#endregion

		#region ICopyable Member
		
		public object Clone()
		{
			return new UValueSectionLayer(this);
		}
		
		public void CopyValuesFrom(UValueSectionLayer source)
		{
			source.CopyValuesTo(this);
		}
		
		public void CopyValuesTo(UValueSectionLayer des)
		{
			// A destination without a material gets a clone of the source's, or null. One that
			// already has a material keeps that object and takes the source's values into it, so
			// other holders of that object see the change.
			if (des.material == null)
			{
				des.material = this.material == null ? null : this.material.Clone() as AECMaterial;
			} 
			else 
			{
				des.material.CopyValuesFrom(this.material);
			}
			des.thickness = this.thickness;
		}
		
		#endregion
		
		
	}
}
