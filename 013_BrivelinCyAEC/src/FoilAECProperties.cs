/*
 * Holds a foil's properties: the name inherited from BaseProperties plus Level, the offset that
 * BFoilAEC adds to its story's level. It copies itself for cloning and for dialog data exchange,
 * saves Level under the key "Level" for serialization, and adds one property page bound to itself
 * to a properties dialog.
 */
using System;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC
{
	[Serializable]
	public class FoilAECProperties : BaseProperties, ICyDialogPageProvider
	{
		private double level;

		public FoilAECProperties()
			: base( typeof( BFoilAEC ), 0 )
		{
		}

		public FoilAECProperties( FoilAECProperties source )
			: base( source )
		{
			// Level is the only field declared here, so Copy moving it completes the copy started
			// by the base constructor.
			if ( source == null ) throw new BaseArgumentNullException( "source", "FoilAECProperties.FoilAECProperties(...) - " );
			source.Copy( this );
		}

		protected FoilAECProperties( System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context )
			:
			base( info, context )
		{
			this.level = ( double )info.GetValue( "Level", typeof( double ) );
		}

		#region Properties

		public double Level
		{
			get { return level; }
			set { level = value; }
		}

		#endregion Properties

		#region CyDialogData Members

		public override void CopyValuesTo( CyDialogData destination )
		{
			if ( destination == null )
				throw new BaseArgumentNullException( "destination" );

			// Copying onto itself returns early. A destination of another type is rejected with an
			// exception before any field is written.
			if ( destination == this )
				return;

			FoilAECProperties props = destination as FoilAECProperties;
			if ( props == null )
				throw new BaseArgumentException( "destination is not of type \"" + this.GetType().ToString() + "\"" );

			// Only objectName and Level are transferred; this method does not call the base
			// CopyValuesTo.
			props.objectName = this.objectName;

			this.Copy( props );
		}

		#endregion

		#region ICyDialogPageProvider Members

		public bool AddDialogPages( CyDialogPageArgs args )
		{
			if ( args == null )
			{
				return false;
			}

			FoilAECPropertiesPage propertyPage = new FoilAECPropertiesPage();
			propertyPage.ListImage = ResourceHelper.LoadBitmap( "plan.bmp" );
			propertyPage.TreeImage = ResourceHelper.LoadBitmap( "workingplane.bmp" );
			propertyPage.SetDataReference( this );
			args.PageDialog.Text = ResourceHelper.GetString( "PaneTab.Foil" );
			// The page goes under the parent node when one is given, otherwise at the top level of
			// the page container. The dialog title is set in either case.
			if ( args.ParentPageNode != null )
			{
				CyPageNode pn = args.ParentPageNode.PageNodes.Add( propertyPage );
			}
			else
			{
				CyPageNode pn = args.PageContainer.PageNodes.Add( propertyPage );
			}

			return true;
		}

		#endregion

		public override object Clone()
		{
			return new FoilAECProperties( this );
		}

		public override void GetObjectData( System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context )
		{
			base.GetObjectData( info, context );

			info.AddValue( "Level", this.level );
		}

		private void Copy( FoilAECProperties dest )
		{
			dest.level = this.level;
		}
	}
}
