/*
 * Draws a multi-copy tool's cursor as several copies of one base object, each shifted by one of
 * the tool's translations minus its start point. In 2D views, the object's cursor lines are
 * fetched once per view, cached under the view's Guid, and drawn at every offset. In 3D views, one
 * cursor node is fetched and cloned into a group node held in the inherited visuObject, one child
 * per translation. Update builds these caches, the draw methods call it lazily, and Dispose
 * releases both scene nodes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Tools.MultiCopy
{
	public class CursorMultiCopy : Brivelin.CyCore.Cursors.Cursor
	{
		private readonly BaseObject _baseObject;
		/// <summary>
		/// Cursor lines per 2D view, keyed by ViewManGuid; an entry is added once and reused on
		/// every later draw of that view.
		/// </summary>
		private readonly Dictionary<Guid, Line2List> _cursorLineList =
			new Dictionary<Guid, Line2List>();
		/// <summary>
		/// The single 3D cursor node used as the template for every clone in visuObject.
		/// </summary>
		private ISceneNode _visuObjectOfCursor;
		private bool _isDisposed;
		
		public CursorMultiCopy(
			Tool tool, BaseObject baseObject)
		: base(tool)
		{
			if (baseObject == null)
			throw new BaseArgumentNullException(A.UA.L(4099));
				
			_baseObject = baseObject;
		}
		
		protected override void Dispose(bool disposing)
		{
			try
			{
				// Repeat calls return at once, and the finally block still passes them to
				// base.Dispose.
				if (_isDisposed)
				return;
				// Scene nodes are released only on explicit disposal; otherwise the object is only
				// marked disposed.
				if (disposing)
				{
					if (_visuObjectOfCursor != null)
					{
						SceneManager.DisposeSceneNode(
							_visuObjectOfCursor);
						_visuObjectOfCursor = null;
					}
					if (visuObject != null)
					{
						SceneManager.DisposeSceneNode(
							visuObject);
						visuObject = null;
					}
				}
				_isDisposed = true;
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		
		public override
		void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			ViewMap3D viewMap3D = viewMap as ViewMap3D;
			if (viewMap3D != null)
			{
				// Update runs only while no 3D cursor node exists; after that, the group node is
				// added as already built.
				if (_visuObjectOfCursor == null)
				this.Update(viewMap.ViewMan);
					
				if (visuObject != null)
				viewMap3D.AddVisuObject(visuObject);
			}
		}
		public override
		void Draw(System.Drawing.Graphics graphics,
			IViewMapGeo viewMap, Vector3 point)
		{
			base.Draw(graphics, viewMap, point);
			
			Line2List cursorLines = null;
			ViewMan2D viewMan2D = viewMap.ViewMan as ViewMan2D;
			if (viewMan2D != null)
			{
				if (!_cursorLineList.ContainsKey(
					viewMan2D.ViewManGuid))
				this.Update(viewMan2D);
					
				cursorLines = _cursorLineList[
					viewMan2D.ViewManGuid];
			}
			if (cursorLines != null)
			{
				// Example: with StartPoint (0,0,0) and translations (10,0,0) and (20,0,0), the
				// lines are drawn twice, offset by 10 and by 20 along X.
				foreach (Vector3 translation in MultiCopyTool.Translations)
				DrawViewManLines2D(graphics, viewMap,
					translation - MultiCopyTool.StartPoint,
					cursorLines);
			}
		}
		
		public void Update(ViewMan viewMan)
		{
			ViewMan2D viewMan2D = viewMan as ViewMan2D;
			ViewMan3D viewMan3D = viewMan as ViewMan3D;
			
			if (viewMan2D != null)
			{
				if (!_cursorLineList.ContainsKey(viewMan2D.ViewManGuid))
				_cursorLineList.Add(
					viewMan2D.ViewManGuid,
					viewMan2D.GetCursorLines(_baseObject));
			}
			
			if (viewMan3D != null)
			{
				if (_visuObjectOfCursor == null)
				_visuObjectOfCursor = viewMan3D.GetCursoringObject(
					_baseObject);
					
				if (visuObject != null)
				{
					// A change in the number of translations makes the group stale, so it is
					// disposed and rebuilt rather than patched.
					if (visuObject.ChildCount !=
						MultiCopyTool.Translations.Count)
					{
						SceneManager.DisposeSceneNode(visuObject);
						visuObject = null;
					}
				}
				
				if (visuObject == null)
				{
					if (_visuObjectOfCursor != null)
					{
						IGroupNode visuObjectOfCursor =
							SceneManager.CreateGroupNode();
							
						foreach (Vector3 translation in MultiCopyTool.Translations)
						{
							ISceneNode cursorInstance =
								_visuObjectOfCursor.Clone(false, false);
							
							cursorInstance.TransformControl.MoveBy(
								translation - MultiCopyTool.StartPoint);
								
							visuObjectOfCursor.AddChild(cursorInstance);
						}
						
						// With no translations the group is empty, so it is disposed and
						// visuObject stays null.
						if (visuObjectOfCursor.ChildCount > 0)
						{
							visuObject = visuObjectOfCursor;
						}
						else
							SceneManager.DisposeSceneNode(visuObjectOfCursor);
					}
				}
				else
				{
					// With a matching child count, each child is reset to the template's current
					// transform and then moved again, so new translation values take effect
					// without a rebuild.
					for (int i = 0; i < MultiCopyTool.Translations.Count; ++i)
					{
						if (i < visuObject.ChildCount)
						{
							ISceneNode child = visuObject.GetChild(i);
							if (child != null)
							{
								child.TransformControl.SetTransform(
									_visuObjectOfCursor.TransformControl.
										GetTransform());
										
								child.TransformControl.MoveBy(
									MultiCopyTool.Translations[i]-MultiCopyTool.StartPoint);
							}
						}
					}
				}
			}
		}
		
		private ToolMultiCopy MultiCopyTool
		{
			// Null when the owning tool is not a ToolMultiCopy.
			get { return (tool as ToolMultiCopy); }
		}
	}
}
