/*
 * Represents imported drawing geometry as a document symbol built from a V2D object list and a
 * file name. The object list is written under the "V2DObjects" key and read back with the same key
 * in the serialization constructor. Once the document finishes deserializing, the list's owner is
 * promoted to this symbol. The symbol adds a scaling entry to its custom tasks, which pushes
 * ToolScaleC1DxfSymbol onto the document tool stack. Its C1DxfDrawingProperties are exposed
 * through DrawingProps.
 */
using System;
using System.Runtime.Serialization ;
using System.Windows.Forms ;
using System.Diagnostics ;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyCore ;
using Brivelin.CyCore.Collections ;
using Brivelin.CyCore.Graphics2D ;
using Brivelin.CyCore.Tools ;
using Brivelin.CyCore.V2D ;
using Brivelin.CyMath ;
using Brivelin.CyGUI.Base ;

using Brivelin.PlugIns.C1DxfDwg.Resources;

namespace Brivelin.Plugins.C1DxfDwg
{
	[Serializable()]
	public class C1DxfDrawingSymbol : BSymbol, ICustomTaskProvider
	{
		#region Constructors
		public C1DxfDrawingSymbol( Document doc, V2DObjectList v2dObjectList, String fileName) 
			: base( doc, v2dObjectList, fileName )
		{
			// The priority is set two below the wall drawing priority of CyAEC.AECManager.
			this.DrawingPriority = CyAEC.AECManager.wallDrawingPriority - 2; 
		}
   		/// <summary>
		/// Clone c'tor.
		/// </summary>
		/// <param name="source"></param>
		public C1DxfDrawingSymbol( C1DxfDrawingSymbol source ) : base( source ) { }
		/// <summary>
		/// Serialization c'tor.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected C1DxfDrawingSymbol( SerializationInfo info, StreamingContext context) : base( info,context )
		{
			v2dObjects = (V2DObjectList)info.GetValue("V2DObjects",typeof(V2DObjectList));
		}

		#endregion

		#region ISerializable & IDeserializationCallback

		/// <summary>
		/// ISerializable member
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("V2DObjects", v2dObjects);
		}

		/// <summary>
		/// Get a type name.
		/// </summary>
		/// <param name="nameCase"></param>
		/// <returns></returns>
		public override String GetTypeName( TypeNameCase nameCase )
		{
			// Lower and upper case map to the same resource string and plural maps to another,
			// while every other case falls to the base.
			switch( nameCase )
			{
				default : return base.GetTypeName( nameCase ) ;
				case TypeNameCase.LowerCase :
				case TypeNameCase.UpperCase :
					return ResourceHelper.GetString( "strDXFSymbol" ) ;
				case TypeNameCase.Plural :
					return ResourceHelper.GetString( "strDrawingPlural" ) ;
			}
		}


		#endregion

		#region BaseObject overrides

		/// <summary>
		/// Clones this object.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// The object initializer gives the copy a fresh objectGuid after the copy constructor
			// runs, so it is a distinct document object.
			C1DxfDrawingSymbol newObj = new C1DxfDrawingSymbol( this ) { objectGuid = Guid.NewGuid() };

			return newObj;
		}

		/// <summary>
		/// Clone for undo/redo functionality.
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			// Unlike Clone, this method assigns no new objectGuid.
			C1DxfDrawingSymbol newObject = new C1DxfDrawingSymbol( this ) ;
			return newObject ;
		}

		public override void OnDeserialization(Object sender)
		{
			// Exceptions from the base callback are caught and dropped, so deserialization carries
			// on past this symbol.
			try
			{ base.OnDeserialization(sender); }
			catch
			{ }
		}

		/// <summary>
		/// Called when document has been completely deserialized.
		/// </summary>
		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();
			// This runs after the base finish step, and the null check covers a symbol that was
			// read without objects.
			if(v2dObjects != null) v2dObjects.PromoteOwner( this ) ;
		}
		
		#endregion
		#region AddCustomTasks
		/// <summary>
		/// Add Scale menu entries
		/// </summary>
		/// <param name="customTasks"></param>
		/// <returns></returns>
		public override bool AddCustomTasks(CustomTaskList customTasks)
		{
			// The base result is not passed on, and true is returned after the scaling task is
			// added.
			bool rc = base.AddCustomTasks( customTasks ) ;
			int index = customTasks.Add( new CustomTask( ResourceHelper.GetString( "mnuAdjustScaling" ), new EventHandler( onCustomScaleMenu_Click ), Shortcut.None ) ) ;

			return true ;
		}
		#endregion
		#region Properties
		/// <summary>
		/// Drawing properties of the symbol.
		/// </summary>
		[AssignablePropertyAttribute( typeof( ResourceHelper ), "strDrawingProps" )]
		public virtual C1DxfDrawingProperties DrawingProps
		{
			// The entry is looked up by type in objectProps, and the as cast yields null when the
			// returned object is not a C1DxfDrawingProperties.
			get{ return objectProps.GetTypedObject( typeof( C1DxfDrawingProperties ) ) as C1DxfDrawingProperties ;}
		}

		#endregion

		private void onCustomScaleMenu_Click( object sender,EventArgs e )
		{
			try
			{
				// Failures while creating or pushing the tool are logged with their stack trace
				// instead of reaching the menu.
				ToolScaleC1DxfSymbol toolScale = new ToolScaleC1DxfSymbol( this, ResourceHelper.GetString( "mnuAdjustScaling" ) );
				objectDocument.ToolStack.Push( toolScale, true );
			}
			catch( Exception ex )
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error );
			}
		}
	}

}
