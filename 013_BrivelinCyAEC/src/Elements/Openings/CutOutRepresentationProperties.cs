using System;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;


namespace Brivelin.CyAEC.Elements.Openings
{
	/// <summary>
	/// Class CutOutRepresentationProperties
	/// </summary>
	[Serializable]
	public class CutOutRepresentationProperties : OpeningRepresentationProperties, ICyDialogPageProvider
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="CutOutRepresentationProperties"/> class.
		/// </summary>
		public CutOutRepresentationProperties() : base(typeof(BaseCutOut), 0)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CutOutRepresentationProperties"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public CutOutRepresentationProperties(CutOutRepresentationProperties source) : base(source)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CutOutRepresentationProperties"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected CutOutRepresentationProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
		}

		#endregion

		#region ICyDialogPageProvider Members

		/// <summary>
		/// Adds all dialog pages.
		/// </summary>
		/// <param name="args">The <see cref="Brivelin.CyGUI.Base.CyDialogPageArgs" /> instance containing the event data.</param>
		/// <returns><c>true</c> if the dialog pages could be added, otherwise <c>false</c>.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// Both events are raised on the same args, so handlers that add pages while adding see
			// what the added handlers then receive; this always reports success.
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
			
			FireAddingDialogPages(e);
			FireAddedDialogPages(e);
			return true;
		}

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>
		/// A new object that is a copy of this instance.
		/// </returns>
		public override object Clone()
		{
			// The copy constructor does only the base copy, since this class adds no state of its
			// own.
			return new CutOutRepresentationProperties(this);
		}

		#endregion
    }
}
