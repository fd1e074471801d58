/*
 * Holds the X and Y scale factors of an imported drawing symbol and moves them between instances,
 * serialization streams and configuration defaults. The same "ScaleX" and "ScaleY" keys are used
 * for both serialized data and configuration options, so renaming a key affects both paths. Every
 * copy goes through CopyYourValuesTo, which the copy constructor, Clone and CopyValuesTo all
 * reach. UpdateScaling derives the factors from the parent symbol's geometry and then notifies the
 * dialog.
 */
using System;
using System.Runtime.Serialization ;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore ;
using Brivelin.CyCore.Graphics2D ;
using Brivelin.CyCore.V2D ;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI.Base;

namespace Brivelin.Plugins.C1DxfDwg
{
	[Serializable()]
	public class C1DxfDrawingProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{

		private double				scaleX ;
		private double				scaleY ;

		bool disposed = false;

		#region Constructors

		/// <summary>
		/// Both scale factors start at 1.0.
		/// </summary>
		public C1DxfDrawingProperties() : base( typeof(C1DxfDrawingSymbol), 0  ) 
		{
			scaleX = 1.0 ;
			scaleY = 1.0 ;

		}

		/// <summary>
		/// The base copy constructor runs before this null check, and only the two scale factors
		/// are copied here.
		/// </summary>
		public C1DxfDrawingProperties( C1DxfDrawingProperties source ) : base( source )
		{ 
			if( source == null){
				throw new BaseArgumentNullException("source", "C1DxfDrawingProperties - source =  null") ; 
			}

			source.CopyYourValuesTo( this ) ; 
		}

		/// <summary>
		/// The key names must match those written by GetObjectData.
		/// </summary>
		protected C1DxfDrawingProperties( SerializationInfo info, StreamingContext context ) : base( info, context )
		{
			scaleX = info.GetDouble( "ScaleX" ) ;
			scaleY = info.GetDouble( "ScaleY" ) ;

		}
		#endregion

		#region Properties

		public double ScaleX
		{
			set{ scaleX = value;}
			get{ return scaleX ; }
		}

		public double ScaleY
		{
			set{ scaleY = value; }
			get{ return scaleY ; }
		}

		#endregion
		#region ICyDialogData Members

		/// <summary>
		/// Copying onto itself returns at once, and a null destination or one of another type
		/// throws instead of copying.
		/// </summary>
		public override void CopyValuesTo( CyDialogData destination )
		{
			if( destination == null){
				throw new BaseArgumentNullException("CustomObjectProperties - destination = null") ; 
			}

			if( destination == this ){ 
				return ;
			}

			C1DxfDrawingProperties objectProperties = destination as C1DxfDrawingProperties ;
			if( objectProperties == null){
				throw new BaseArgumentException("CustomObjectProperties - clone is not of type CustomObjectProperties.") ; 
			}

			this.CopyYourValuesTo( objectProperties ) ; 
		}

		#endregion
		#region ICyDialogPageProvider Members

		public bool AddDialogPages( CyDialogPageArgs args )
		{
			if( args == null ) 
				return false ;

			return true;
		}

		#endregion
		#region ICyDialogDefaultsProvider Members

		/// <summary>
		/// A missing option or a null value leaves the current factor unchanged, and a stored value
		/// is unboxed as a double. Returns false only when the event has no configuration category.
		/// </summary>
		public bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			CyConfigCategory rootCategory = eventArgs.ConfigCategory ;
			if( rootCategory == null ) 
				return false ;

			CyConfigOption configOption;

			configOption = rootCategory.Options["ScaleX"] ;
			if( configOption != null )
			{
				if( configOption.Value != null )
				{
					scaleX = (double)configOption.Value ;
				}
			}

			configOption = rootCategory.Options["ScaleY"] ;
			if( configOption != null )
			{
				if( configOption.Value != null )
				{
					scaleY = (double)configOption.Value ;
				}
			}

			return true;
		}

		/// <summary>
		/// Options are fetched with the indexer's true flag. The result is whatever PersistChanges
		/// reports, so a failed save returns false even though the fields were already written to
		/// the options.
		/// </summary>
		public bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			CyConfigCategory rootCategory = eventArgs.ConfigCategory ;
			if( rootCategory == null ) 
				return false ;

			CyConfigOption configOption;

			configOption = rootCategory.Options["ScaleX", true] ;
			if( configOption != null )
			{
				configOption.Value = scaleX ;
			}

			configOption = rootCategory.Options["ScaleY", true] ;
			if( configOption != null )
			{
				configOption.Value = scaleY ;
			}

			return rootCategory.Configuration.PersistChanges() ;
		}

		#endregion
		/// <summary>
		/// Clone this.
		/// </summary>
		/// <returns></returns>
		public override Object Clone()
		{
			return new C1DxfDrawingProperties( this ) ;
		}
		/// <summary>
		/// The flag is set on the first call, and the finally block runs the base disposal on every
		/// call.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			try 
			{
				if (!this.disposed)
				{
				// Note disposing has been done.
				disposed = true;
				}
			}
			finally 
			{
				base.Dispose( disposing );
			}

		}
		#region ISerializable Members

		/// <summary>
		/// Called when this object is serialized.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context ) ;
			info.AddValue("ScaleX", scaleX ) ;
			info.AddValue("ScaleY", scaleY ) ;
		}

		#endregion

		/// <summary>
		/// Each factor is the target size divided by the parent's bounding box size. For example, a
		/// 200 by 100 box with width 50 and height 50 gives scaleX 0.25 and scaleY 0.5. Nothing
		/// changes if the parent is not a BSymbol, has no object list or has an empty box.
		/// Otherwise FireUpdateDialog(null) is raised after both factors are set.
		/// </summary>
		public void UpdateScaling( double width, double height )
		{
			BSymbol symbol = Parent as BSymbol ;
			if( symbol != null )
			{
				if( symbol.V2DObjects != null )
				{
					V2DBoundingBox bbox = symbol.V2DObjects.GetBoundingBox() ;
					if( !bbox.IsEmpty )
					{
						scaleX = width/bbox.Width ;
						scaleY = height/bbox.Height ;

						this.FireUpdateDialog( null ) ; 
					}
				}
			}
		}

#region Private methods.

		/// <summary>
		/// Copy "my" data to another C1DxfDrawingProperties object.
		/// </summary>
		/// <param name="props"></param>
		private void CopyYourValuesTo( C1DxfDrawingProperties props )
		{ 
			props.scaleX = scaleX ;
			props.scaleY = scaleY ;
		}

#endregion
	}
}
