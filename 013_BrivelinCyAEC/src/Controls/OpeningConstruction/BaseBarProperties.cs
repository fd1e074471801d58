/*
 * Holds the dialog-side data for a bar: a clone of the BarBase taken at construction and when
 * copying, so edits on a properties page change this clone rather than the bar it came from.
 * CopyValuesTo passes the clone's values to another BaseBarProperties. GetObjectData and the
 * serialization constructor store and restore the bar under one key. AddDialogPages inserts a
 * BaseBarPropertiesPage bound to this object into the dialog's page tree.
 */
using System;
using System.Resources;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	[Serializable()]
	public class BaseBarProperties : AECProperties, Brivelin.CyGUI.Base.ICyDialogPageProvider
	{
		/// <summary>
		/// The base is told that the owning object type is A.BarObject; the given bar is cloned at
		/// once, so it must not be null.
		/// </summary>
		public BaseBarProperties( Brivelin.CyAEC.Elements.OpeningConstruction.BarBase bar ) : base( typeof( A.BarObject ), 0 )
		{
			this.bar = (Brivelin.CyAEC.Elements.OpeningConstruction.BarBase)bar.Clone();
		}

		/// <summary>
		/// The null check runs only after the base constructor has already received source.
		/// </summary>
		public BaseBarProperties( BaseBarProperties source ) : base( source )
		{
			if (source == null) throw new Brivelin.PrilaZo.BaseArgumentNullException(A.PP.L(0x11df));
			this.bar = (Brivelin.CyAEC.Elements.OpeningConstruction.BarBase)source.bar.Clone();
		}

		/// <summary>
		/// Reads the bar back under the same key that GetObjectData writes it with; the two keys
		/// must stay equal.
		/// </summary>
		protected BaseBarProperties( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
			this.bar = (Brivelin.CyAEC.Elements.OpeningConstruction.BarBase) info.GetValue( A.PP.L(0x13401), typeof( Brivelin.CyAEC.Elements.OpeningConstruction.BarBase ));
		}

		/// <summary>
		/// Copying to itself does nothing, and a destination of another type is rejected before
		/// anything is copied. Bar values go into the destination's own bar clone instead of
		/// replacing its reference.
		/// </summary>
		public override void CopyValuesTo( CyDialogData destination )
		{
			if (destination == null) 
				throw new BaseArgumentNullException( A.PP.L(0x1111) );

			if (destination == this)
				return;

			BaseBarProperties destProps = destination as BaseBarProperties;
			if (destProps == null) 
				throw new BaseArgumentException( A.PP.L(0x13360), A.PP.L(0x1111) );

			base.CopyValuesTo( destination );
			bar.CopyValuesTo( destProps.bar );
		}

		#region  ICyDialogPage Implementation
		/// <summary>
		/// The page is added under the parent node when one is given, and at the top level of the
		/// container otherwise; the method always reports success.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			BaseBarPropertiesPage page = new BaseBarPropertiesPage();
			page.SetDataReference( this );
			page.TreeImage = ResourceHelper.LoadBitmap( A.PP.L(0x133b7) );
			page.ListImage = ResourceHelper.LoadBitmap( A.PP.L(0x133dc) );

			if (args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add( page );
			else
			{
				CyPageNode node = args.PageContainer.PageNodes.Add( page );
			}
			
			return true;
		}
		#endregion		

		public override object Clone()
		{
			return new BaseBarProperties( this );
		}

		public override void GetObjectData( SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData( info, context );
			info.AddValue( A.PP.L(0x13401), this.bar );
		}

		public Brivelin.CyAEC.Elements.OpeningConstruction.BarBase Bar
		{
			get
			{
				return bar;
			}
		}

		#region variables
		/// <summary>
		/// The reference never changes after construction, but the bar's contents can still be
		/// overwritten, for example by CopyValuesTo from another properties object.
		/// </summary>
		readonly Brivelin.CyAEC.Elements.OpeningConstruction.BarBase bar;
		#endregion
	}
}
