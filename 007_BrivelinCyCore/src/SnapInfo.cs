/*
 * A list of SnapData candidates that also carries the snap context: the view map, the 2D point,
 * and the scene nodes to leave out.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;

namespace Brivelin.CyCore
{
	public class SnapInfo : SnapDataList
	{
		#region Constructors (1) 

		public SnapInfo()
		{
		}

		#endregion Constructors 

        #region Fields (3) 

        private ViewMapGeo viewMap;

		private Vector2 point2D;

		private ISceneNodeList ignoreObjects;

      #endregion Fields 

      	#region Properties (3) 

		public ViewMapGeo ViewMap
		{
			get
			{
				return viewMap;
			}
			set
			{
				// Null is ignored here and for Point2D, so neither can be cleared once it is set.
				if (value != null)
				{
					viewMap = value;
				}
			}
		}

		public Vector2 Point2D
		{
			get
			{
				return point2D;
			}
			set
			{
				if (value != null)
				{
					point2D = value;
				}
			}
		}

		public ISceneNodeList IgnoreObjects
		{
			get
			{
				// Created empty on first read. Callers add the nodes to skip to this list.
				if (ignoreObjects == null)
				{
					ignoreObjects = new SceneNodeList();
				}
				return ignoreObjects;
			}
		}

		#endregion Properties 

    }
}
