using System;

using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	/// <summary>
	/// Properties of the colour plot element (PsiColorElement); the element takes none of them.
	/// </summary>
	[Serializable]
	public class PsiColorProperties : AECProperties, ICloneable, global::System.Runtime.Serialization.ISerializable
	{
		public PsiColorProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
		{
		}
		public PsiColorProperties(PsiColorProperties source) : base(source)
		{
		}
		protected PsiColorProperties(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}

		public override object Clone()
		{
			return new PsiColorProperties(this);
		}
	}
}
