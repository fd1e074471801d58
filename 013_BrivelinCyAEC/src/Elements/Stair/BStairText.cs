/*
 * Represents a text object that belongs to a stair and adds no state of its own, so construction
 * and deserialization are passed straight to BChildText. Clone makes an independent copy with a
 * new Guid and no parent, CloneUndo makes a plain copy, and GetTypeName supplies stair-specific
 * resource names for three of the name cases.
 */
using System;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.CyCore.Text;

using Brivelin.CyAEC.Elements.Stair;
using Brivelin.CyAEC.Elements.Wall;

namespace Brivelin.CyAEC.Elements.Stair
{
	#region BStairText (Stair baseobject text)
	// ****************************************************************************************************************
	// ****************************************************************************************************************
	// ****************************************************************************************************************
	/// <summary>
	/// Baseobject text of a BStair baseobjekt.
	/// </summary>
	[Serializable]
	public class BStairText : BChildText
	{
		
		public BStairText(Document doc, BaseObject parentObject, IView view,
			TextProperties properties) : 
				base(doc, parentObject, view, properties, true, typeof(BStairText), 0)
		{
			
		}

		public BStairText(BStairText source) : base(source)
		{

		}

		#region serialization

		/// <summary>
		/// This constructor is required by the Serializable pattern; the base constructor restores
		/// all state because this class declares no fields.
		/// </summary>
		protected BStairText(SerializationInfo info, StreamingContext context):
			base(info, context)
		{

		}
		#endregion serialization

		#region CyCopyableObject Members

		/// <inheritdoc />
		public override object Clone()
		{
			BStairText copyTarget = new BStairText(this);
			// A fresh Guid keeps the copy distinct from its source, and clearing Parent leaves the
			// copy unattached to the source's stair.
			copyTarget.objectGuid = System.Guid.NewGuid();
			copyTarget.Parent = null;
			return copyTarget;
		}

		/// <inheritdoc />
		public override object CloneUndo()
		{
			// Unlike Clone, this resets neither the Guid nor the parent, so the copy keeps
			// whatever identity the copy constructor carries over.
			return new BStairText(this);
		}

        /// <summary>
        /// Retrieve the stair text name depending on the name case index.
        /// </summary>
        /// <param name="nameCase"></param>
        /// <returns></returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                // The default case is listed first but is reached only for cases not named below,
                // which keep the base class names; Reference reuses the singular string.
                default:
                    return base.GetTypeName(nameCase);
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString("strStairTextSingular");
                case TypeNameCase.PluralLast:
                    return ResourceHelper.GetString("strStairTextPlural");
                case TypeNameCase.Reference:
                    return ResourceHelper.GetString("strStairTextSingular");
            }
        }
		#endregion CyCopyableObject Members

	}
	#endregion BStairText (Stair baseobject text)
	// ****************************************************************************************************************
}
