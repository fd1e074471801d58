using System;
using System.Runtime.InteropServices;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;


namespace Brivelin.CyAEC.Elements.Openings
{
	/// <summary>
	/// Class BSillText
	/// </summary>
	[Serializable]
	public class BSillText : BChildText
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="BSillText"/> class.
		/// </summary>
		/// <param name="doc">The <see cref="Brivelin.CyCore.Document"/> instance.</param>
		/// <param name="parentObject">The parent object.</param>
		/// <param name="view">The <see cref="Brivelin.CyCore.IView"/> instance.</param>
		/// <param name="properties">The <see cref="Brivelin.CyCore.Text.TextProperties"/> instance.</param>
		public BSillText(Document doc, BaseObject parentObject, IView view, TextProperties properties) : base(doc, parentObject, view, properties, true,  typeof(BSillText), 0)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BSillText"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public BSillText(BSillText source) : base(source)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BSillText"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected BSillText(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
		}

		#region ICloneable Members

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>An exact copy of this instance.</returns>
		public override object Clone()
		{
            // A user clone gets a new objectGuid so it is a separate object from the source.
            return new BSillText(this){objectGuid = System.Guid.NewGuid()};
		}

		/// <summary>
		/// Clones the undo.
		/// </summary>
		/// <returns>The clone instance.</returns>
		public override object CloneUndo()
		{
			// The undo copy keeps the source's identity, so restoring it puts back the same object
			// rather than a new one.
			return new BSillText(this);
		}

		#endregion
		#region IUIInfoProvider Members

		/// <summary>
		/// Gets the type name.
		/// </summary>
		/// <param name="nameCase">The <see cref="Brivelin.CyGUI.Base.TypeNameCase"/> enum.</param>
		/// <returns>The string name.</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			// Only the three named cases use sill-text resources; any other case, including
			// unknown values, goes to the base text.
			switch (nameCase)
			{
				case TypeNameCase.Lower:
					return ResourceHelper.GetString("strSillTextLowerCase");
				// Pural is the enum member's own spelling.
				case TypeNameCase.Pural:
					return ResourceHelper.GetString("strSillTextPluralCase");
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("strSillTextSingularCase");
				default:
					return base.GetTypeName(nameCase);
			}
		}
		#endregion
	}
}
