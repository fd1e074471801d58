/*
 * Dialog data for a BGroup that holds a level: the height of the group's lowest point above a
 * working plane. InitializeLevel measures it from the group's objects, and the user edits it on a
 * GroupPropertiesPage added by AddDialogPages. MoveObjectsToLevel then shifts every object
 * vertically so the measured height matches the stored level. GetMinimumZ does the measuring by
 * merging the world-space bounds of the objects. Copying, cloning and serialization carry the
 * level along with the base data. Both level methods act only when the parent is a BGroup.
 */
using System.Runtime.Serialization;

using Brivelin.MeltaBex.SceneGraph;
using Brivelin.MeltaBex.Public;

using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath;

namespace Brivelin.CyCore
{
	[System.Serializable]
	public class GroupProperties : Brivelin.CyCore.BaseProperties, Brivelin.CyGUI.Base.ICyDialogPageProvider
	{
		private double level;

		/// <summary>
		/// Passes the BGroup type and 0 to the base; level starts at 0 until InitializeLevel or the
		/// setter changes it.
		/// </summary>
		public GroupProperties() : base(typeof(Brivelin.CyCore.BGroup), 0)
		{
		}

		public GroupProperties(Brivelin.CyCore.GroupProperties source) : base(source)
		{
			if (source == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(9099), A.UA.L(9541));
			}
			source.CopyLevelTo(this);
		}

		protected GroupProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
			this.level = (double)info.GetValue(A.UA.L(9088), typeof(double));
		}

		public double Level
		{
			get
			{
				return this.level;
			}
			set
			{
				this.level = value;
			}
		}

		public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
		{
			if (destination == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentNullException(A.UA.L(7558));
			}
			if (destination == this)
			{
				return;
			}
			// Other dialog data types throw instead of being partly filled.
			Brivelin.CyCore.GroupProperties groupProperty = destination as Brivelin.CyCore.GroupProperties;
			if (groupProperty == null)
			{
				throw new Brivelin.PrilaZo.BaseArgumentException(A.UA.L(9384));
			}
			// Only the object name and the level are set on the destination by this method.
			groupProperty.objectName = this.objectName;
			this.CopyLevelTo(groupProperty);
		}

		public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}
			Brivelin.CyCore.GroupPropertiesPage groupPropertiesPage = new Brivelin.CyCore.GroupPropertiesPage();
			groupPropertiesPage.ListImage = ResourceHelper.LoadBitmap(A.UA.L(9499));
			groupPropertiesPage.TreeImage = ResourceHelper.LoadBitmap(A.UA.L(9520));
			groupPropertiesPage.SetDataReference(this);
			// The page is nested under the parent page node when there is one; otherwise it goes
			// at the top level of the page container.
			if (args.ParentPageNode != null)
			{
				Brivelin.CyGUI.Base.CyPageNode cyPageNodes = args.ParentPageNode.PageNodes.Add(groupPropertiesPage);
			}
			else
			{
				Brivelin.CyGUI.Base.CyPageNode pageNodes = args.PageContainer.PageNodes.Add(groupPropertiesPage);
			}
			return true;
		}

		public override object Clone()
		{
			return new Brivelin.CyCore.GroupProperties(this);
		}

		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue(A.UA.L(9088), this.level);
		}

		/// <summary>
		/// The caller supplies the working-plane height, while MoveObjectsToLevel reads
		/// parent.Foil.WorkingPlane.PlanePoint.z. Calling this with that value and then calling
		/// MoveObjectsToLevel moves nothing. A parent that is not a BGroup leaves level unchanged.
		/// </summary>
		public void InitializeLevel(double workingPlaneLevel)
		{
			Brivelin.CyCore.BGroup parent = base.Parent as Brivelin.CyCore.BGroup;
			if (parent == null)
			{
				return;
			}
			this.level = GetMinimumZ(parent.BaseObjectList) - workingPlaneLevel;
		}

		public void MoveObjectsToLevel()
		{
			Brivelin.CyCore.BGroup parent = base.Parent as Brivelin.CyCore.BGroup;
			if (parent == null)
			{
				return;
			}
			// This is the current height of the lowest point above the foil's working plane.
			// Example: plane at z 2 and lowest point at z 5 give 3; with level 4 the difference is
			// 1, and every object moves up by 1.
			double num = GetMinimumZ(parent.BaseObjectList) - parent.Foil.WorkingPlane.PlanePoint.z;
			double num2 = this.level - num;
			// Differences that NearZero accepts are skipped, so objects already at the level are
			// not moved.
			if (Brivelin.CyMath.Util.NearZero(num2))
			{
				return;
			}
			// Only Z changes, and all objects get the same offset, so their positions relative to
			// each other stay.
			Brivelin.CyMath.Vector3 vector3 = new Brivelin.CyMath.Vector3(0, 0, num2);
			foreach (Brivelin.CyCore.BaseObject baseObject in parent.BaseObjectList)
			{
				baseObject.Move(vector3, false);
			}
		}

		private void CopyLevelTo(Brivelin.CyCore.GroupProperties destination)
		{
			destination.level = this.level;
		}

		private static double GetMinimumZ(Brivelin.CyCore.Collections.BaseObjectCollList objectList)
		{
			// A null or empty list gives 0.
			if (objectList == null || objectList.Count == 0)
			{
				return 0;
			}
			Brivelin.CyCore.ViewMan2D viewMan2D = null;
			// Only the first object's Document is checked, and its view managers serve all
			// objects; without a document the result is 0.
			if (objectList[0].Document == null)
			{
				return 0;
			}
			// Ends with the first top view among the 2D view managers, or else the last 2D one
			// seen, or null if there is none.
			foreach (Brivelin.CyCore.ViewMan current in objectList[0].Document.ViewManContainer)
			{
				if (!(current is Brivelin.CyCore.ViewMan2D))
				{
					continue;
				}
				viewMan2D = current as Brivelin.CyCore.ViewMan2D;
				if (!(current is Brivelin.CyCore.ViewManTopView))
				{
					continue;
				}
				break;
			}
			Brivelin.MeltaBex.SceneGraph.BoundingBox boundingBox = new Brivelin.MeltaBex.SceneGraph.BoundingBox();
			foreach (Brivelin.CyCore.BaseObject current2 in objectList)
			{
				// Constructional elements add their scene node's world bounds; elements without a
				// scene node are left out.
				if (current2 is Brivelin.CyCore.BConstructionalElement)
				{
					Brivelin.MeltaBex.Public.ISceneNode visualizationObject = (current2 as Brivelin.CyCore.BConstructionalElement).GetVisualizationObject();
					if (visualizationObject == null)
					{
						continue;
					}
					Brivelin.MeltaBex.Public.IBounds worldBounds = visualizationObject.WorldBounds;
					boundingBox.AddBounds(worldBounds);
				}
				else
				{
					// Other objects need a 2D view manager and are skipped when there is none.
					if (viewMan2D == null)
					{
						continue;
					}
					// The object's 2D outline in that view is mapped point by point back to world
					// coordinates, and its bounds join the total.
					Brivelin.CyMath.Geo2D.Poly2 poly2 = current2.GetPoly2D(viewMan2D);
					Brivelin.MeltaBex.Public.IBounds boundingBox1 = new Brivelin.MeltaBex.SceneGraph.BoundingBox();
					foreach (Brivelin.CyMath.Vector2 vector2 in poly2.Points)
					{
						Brivelin.CyMath.Vector3 vector3 = viewMan2D.ViewManCtoWC(new Brivelin.CyMath.Vector3(vector2));
						boundingBox1.AddPoint(vector3.x, vector3.y, vector3.z);
					}
					boundingBox.AddBounds(boundingBox1);
				}
			}
			// The lowest Z over all merged bounds.
			return boundingBox.BoxMin.z;
		}
	}
}
