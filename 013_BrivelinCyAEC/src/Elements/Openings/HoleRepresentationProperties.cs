/*
 * Holds the representation settings for hole openings, adding no values beyond those the base
 * class keeps. The HoleType given at construction is cast to an integer and passed to the base
 * together with typeof(BaseHole). Copy construction, deserialization and Clone defer wholly to the
 * base constructors. AddDialogPages only raises the adding and added events with the same
 * arguments and returns true.
 */
namespace Brivelin.CyAEC.Elements.Openings
{
	#region Usings

	using System;
	
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	 

	#endregion

	[Serializable]
	public class HoleRepresentationProperties : OpeningRepresentationProperties, ICyDialogPageProvider
	{
		public HoleRepresentationProperties(HoleType holeType) : base(typeof(BaseHole), (int) holeType)
		{
		}

		public HoleRepresentationProperties(HoleRepresentationProperties source) : base(source)
		{
		}

		protected HoleRepresentationProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
		}

		#region ICyDialogPageDataProvider Members

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(eventArgs);

			this.FireAddedDialogPages(eventArgs);

			return true;
		}

		#endregion

		#region ICloneable Members

		public override object Clone()
		{
			return new HoleRepresentationProperties(this);
		}

		#endregion
	}
}
