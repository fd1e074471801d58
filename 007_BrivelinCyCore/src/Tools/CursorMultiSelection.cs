using System.Drawing;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
	namespace MultiSelection
	{

		/// <summary>
		/// <c>CursorMultiSelection</c> is a <c>Cursor</c> derivate, that implements the behaviour 
		/// of a multi selection <c>Cursor</c>.
		/// </summary>
		public class CursorMultiSelection : Cursor
		{
  #region members
			/// <summary>
			/// Offers access to the <c>MultiSelectionModification</c>s this <c>Cursor</c> is responsible for.
			/// It contains all <c>MultiSelectionModification</c>s selected in the last multi selection
			/// where there was a modification ctrl executed.
			/// </summary>
			private MultiSelectionModificationList multiSelectionMofificationList;
   #endregion
   #region Constructor
			/// <summary>
			/// Constructs a new <c>CursorMultiSelection</c> object.
			/// </summary>
			/// <param name="tool"></param>
			/// <param name="modificationList"></param>
			public CursorMultiSelection( Tool tool, MultiSelectionModificationList modificationList )
				: base( tool )
			{
				multiSelectionMofificationList = modificationList;
			}
   #endregion
   #region Properties
			/// <summary>
			/// Gets/Sets the 3D representation of this <c>Cursor</c>. Returns the 3D representation
			/// of the <c>Cursor</c> of the inner <c>Cursor</c> positioned at index 0 if there
			/// is an inner <c>Cursor</c> represented by this <c>Cursor</c>. Otherwise the base
			/// representation will be returned.
			/// </summary>
			public override ISceneNode Cursor3D
			{
				get
				{
					// With modifications present, the 3D cursor is read from and written to the
					// first one's cursor; otherwise this cursor's own.
					if ( multiSelectionMofificationList != null )
					{
						if ( multiSelectionMofificationList.Count > 0 )
						{
							return multiSelectionMofificationList[0].Cursor.Cursor3D;
						}
					}
					return base.Cursor3D;
				}
				set
				{
					if ( multiSelectionMofificationList != null )
					{
						if ( multiSelectionMofificationList.Count > 0 )
						{
							multiSelectionMofificationList[0].Cursor.Cursor3D = value;
							return;
						}
					}
					base.Cursor3D = value;
				}
			}
   #endregion
   #region Methods
			public override void Draw( Graphics graphics, IViewMapGeo viewMap, Vector3 point )
			{
				IMultiSelectionTool toolWithReferencePoint = tool as IMultiSelectionTool;

				// The modification list is iterated without a null check here, unlike in Cursor3D.
				foreach ( MultiSelectionModification mod in multiSelectionMofificationList )
				{
					if ( mod.Cursor != null )
					{
						// With several objects, or a tool working with a reference point, each
						// cursor is drawn shifted by the tool's ToggleOffset; a single object
						// otherwise draws at its own point.
						if ( multiSelectionMofificationList.Count > 1 || toolWithReferencePoint != null && toolWithReferencePoint.WithReferencePoint == true )
						{
							mod.Cursor.Draw( graphics, viewMap, mod.CurrentPoint - tool.ToggleOffset );
						}
						else
						{
							mod.Cursor.Draw( graphics, viewMap, mod.CurrentPoint );
						}
					}
				}
			}

			public override void Draw3D( IViewMapGeo viewMap, Vector3 point )
			{
				IMultiSelectionTool toolWithReferencePoint = tool as IMultiSelectionTool;

				foreach ( MultiSelectionModification mod in multiSelectionMofificationList )
				{
					if ( mod.Cursor != null )
					{
						if ( multiSelectionMofificationList.Count > 1 || toolWithReferencePoint != null && toolWithReferencePoint.WithReferencePoint == true )
						{
							mod.Cursor.Draw3D( viewMap, mod.CurrentPoint - tool.ToggleOffset );
						}
						else
						{
							mod.Cursor.Draw3D( viewMap, mod.CurrentPoint );
						}
					}
				}
			}

			public override void Clear3D( IViewMapGeo viewMap )
			{
				foreach ( MultiSelectionModification mod in multiSelectionMofificationList )
				{
					if ( mod.Cursor != null )
					{
						mod.Cursor.Clear3D( viewMap );
					}
				}
			}
   #endregion
		}
	}
}
