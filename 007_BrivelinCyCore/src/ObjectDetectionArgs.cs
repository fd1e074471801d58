/*
 * Carries the criteria for picking scene objects, plus room for what the pick finds. Matches
 * applies two tests in order: the object must lie on the active foil unless its foil is a BView,
 * and then it must pass the ObjectTypeFilter. The type lists, PickedNodes and HitPosition are
 * created on first read. UpdateHitRadius converts the selection radius from the application
 * settings into a distance in view coordinates.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyCore
{
	public class ObjectDetectionArgs
	{
		#region Fields (7) 

		private ObjectTypeFilter typeFilter;
		/// <summary>
		/// Used until UpdateHitRadius or the setter replaces it.
		/// </summary>
		private double hitRadius = 0.05;

		private BFoil activeFoil;
		private Vector3 hitPosition;
		private ISceneNode ignoreNode;
		private BaseList<ISceneNode> pickedNodes;
		private bool findNearest;
		#endregion Fields

		#region Constructors (2) 

		public ObjectDetectionArgs()
		{
			typeFilter = new ObjectTypeFilter();
		}

		/// <summary>
		/// A null list leaves the filter without include types, so every type passes that test.
		/// </summary>
		public ObjectDetectionArgs(TypeList includeTypes)
		{
			typeFilter = new ObjectTypeFilter(includeTypes);
		}

		#endregion Constructors 

		#region Properties (11) 

		/// <summary>
		/// Reading this creates an empty include list inside the filter. That makes HasIncludeTypes
		/// true, even though an empty list still lets every type through.
		/// </summary>
		public TypeList IncludeTypes
		{
			get
			{
				if (typeFilter == null)
				{
					typeFilter = new ObjectTypeFilter();
				}
				return typeFilter.IncludeTypes;
			}
		}

		/// <summary>
		/// Reports only whether the list exists, and does not create the filter.
		/// </summary>
		public bool HasIncludeTypes
		{
			get
			{
				return typeFilter != null ? typeFilter.HasIncludeTypes : false;
			}
		}

		public TypeList IgnoreTypes
		{
			get
			{
				if (typeFilter == null)
				{
					typeFilter = new ObjectTypeFilter();
				}
				return typeFilter.IgnoreTypes;
			}
		}

		public bool HasIgnoreTypes
		{
			get
			{
				return typeFilter != null ? typeFilter.HasIgnoreTypes : false;
			}
		}

		public bool CheckBaseTypes
		{
			get
			{
				if (typeFilter == null)
				{
					typeFilter = new ObjectTypeFilter();
				}
				return typeFilter.CheckBaseTypes;
			}
			set
			{
				if (typeFilter == null)
				{
					typeFilter = new ObjectTypeFilter();
				}
				typeFilter.CheckBaseTypes = value;
			}
		}

		public BFoil ActiveFoil
		{
			get
			{
				return activeFoil;
			}
			set
			{
				activeFoil = value;
			}
		}

		public BaseList<ISceneNode> PickedNodes
		{
			get
			{
				if (pickedNodes == null)
				{
					pickedNodes = new BaseList<ISceneNode>();
				}
				return pickedNodes;
			}
		}

		public Vector3 HitPosition
		{
			get
			{
				if (hitPosition == null)
				{
					hitPosition = new Vector3();
				}
				return hitPosition;
			}
		}

        public double HitRadius
        {
            get
            {
                return hitRadius;
            }
            set
            {
                hitRadius = value;
            }
        }

        public ISceneNode IgnoreNode
        {
            get
            {
                return ignoreNode;
            }
            set
            {
                ignoreNode = value;
            }
        }

        public bool FindNearest
        {
            get
            {
                return findNearest;
            }
            set
            {
                findNearest = value;
            }
        }
		#endregion Properties

		#region Methods (2) 

		public bool Matches(BaseObject baseObject)
		{
            if (baseObject == null)
            {
                return false;
            }

			// Objects whose foil is a BView are not held to the active foil, and when there is no
			// active foil, no object is. Example: with active foil A, an object on foil B gives
			// false.
			if (baseObject.Foil is BView == false &&
				activeFoil != null)
			{
				if (activeFoil != baseObject.Foil)
				{
					return false;
				}
			}

			// Every constructor creates the filter, so this branch is taken unless something else
			// clears it.
			if (typeFilter != null)
			{
				return typeFilter.Matches(baseObject);
			}

			return true;
		}

        public void UpdateHitRadius(ViewMap2D viewMap)
        {
            // viewMap must not be null. The points (0,0) and (SelectionRadius,0) are converted,
            // and their distance becomes the radius. Example: a radius of 5 at 0.01 units per step
            // gives 0.05.
            Vector2 p1 = viewMap.DCtoViewManC(new System.Drawing.Point(0, 0));
            Vector2 p2 = viewMap.DCtoViewManC(new System.Drawing.Point(Application.Settings.Selection.SelectionRadius, 0));
            hitRadius = p1.GetDistanceTo(p2);
        }

		#endregion Methods 
	}
}
