/*
 * Event data for picking an object at a point. The bang point and view map go in and stay fixed,
 * while BaseObject starts null and can be set by any handler. A CancelEventArgs made per instance,
 * with Cancel false at first, travels alongside.
 */
using System.ComponentModel;

using Brivelin.CyMath;

namespace Brivelin.CyCore
{
	public class SelectObjectEventArgs : System.EventArgs
	{
		private Brivelin.CyCore.BaseObject baseObject;

		private readonly Brivelin.CyMath.Vector3 bangPoint;

		private readonly Brivelin.CyCore.IViewMapGeo viewMap;

		private readonly System.ComponentModel.CancelEventArgs cancelEventArgs;

		public SelectObjectEventArgs(Brivelin.CyMath.Vector3 bangPoint, Brivelin.CyCore.IViewMapGeo viewMap)
		{
			this.baseObject = null;
			this.bangPoint = bangPoint;
			this.viewMap = viewMap;
			this.cancelEventArgs = new System.ComponentModel.CancelEventArgs();
		}

		public Brivelin.CyCore.BaseObject BaseObject
		{
			get
			{
				return this.baseObject;
			}
			set
			{
				this.baseObject = value;
			}
		}

		public System.ComponentModel.CancelEventArgs CancelEventArgs
		{
			get
			{
				return this.cancelEventArgs;
			}
		}

		public Brivelin.CyMath.Vector3 BangPoint
		{
			get
			{
				return this.bangPoint;
			}
		}

		public Brivelin.CyCore.IViewMapGeo ViewMap
		{
			get
			{
				return this.viewMap;
			}
		}
	}
}
