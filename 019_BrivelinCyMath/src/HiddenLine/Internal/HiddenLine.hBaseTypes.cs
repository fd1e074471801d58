/*
 * Defines Edge2, a 2D edge stored as two indices into a point list, and VisSeg, a visible 3D
 * segment whose Source is exposed through the IVisSeg Tag property, with typed ArrayList wrappers
 * for both.
 */
using System;
using System.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.HiddenLine.Tools;

namespace Brivelin.CyMath.HiddenLine.Internal
{
	/// <summary>
	/// class for edges (2D)
	/// </summary>
	internal class Edge2
	{
		/// <summary>
		/// external id
		/// </summary>
		public object Tag;

		/// <summary>
		/// first vertex
		/// </summary>
		public int Start;

		/// <summary>
		/// second vertex
		/// </summary>
		public int End;

		/// <summary>
		/// Constructor
		/// </summary>
		public Edge2()
		{
			this.Tag = null;
			// -1 marks an edge with no vertices assigned, and both ends must be set before they
			// are used as indices.
			Start = -1;
			End = -1;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="p1">first vertex</param>
		/// <param name="p2">second vertex</param>
		public Edge2(int p1, int p2)
		{
			Tag = null;
			Start = p1;
			End = p2;
		}
	}


	/// <summary>
	/// Typed ArrayList of Edge2; lookups compare references because Edge2 does not override Equals.
	/// </summary>
	internal class Edge2List : System.Collections.ArrayList
	{
		public Edge2List(int capacity)
			: base(capacity)
		{
		}

		public virtual void InsertItem(int index, Edge2 value)
		{
			base.Insert(index, value);
		}

		public virtual void AddItem(Edge2 value)
		{
			int _i = base.Add(value);
		}

		public virtual int IndexOfItem(Edge2 value)
		{
			return base.IndexOf(value);
		}

		public virtual bool ContainsItem(Edge2 value)
		{
			return base.Contains(value);
		}

		public virtual void RemoveItem(Edge2 obj)
		{
			base.Remove(obj);
		}

		public new Edge2 this[int index]
		{
			get
			{
				return ((Edge2)(base[index]));
			}
			set
			{
				base[index] = value;
			}
		}
	}

	/// <summary>
	/// segments in 3d
	/// </summary>
	internal class VisSeg : Brivelin.CyMath.HiddenLine.Tools.IVisSeg
	{
		public object Source;

		public int Index;

		public Vector3 Start;

		public Vector3 End;

		/// <summary>
		/// Constructor
		/// </summary>
		public VisSeg(int index, object tag, Vector3 p1, Vector3 p2)
		{
			Source = tag;
			Index = index;
			// Start and End are new Vector3 objects built from p1 and p2, not the caller's
			// references.
			Start = new Vector3(p1);
			End = new Vector3(p2);
		}

		/// <summary>
		/// Takes Index, Start and End from the 3D segment but uses the given tag as Source,
		/// ignoring s.Tag.
		/// </summary>
		public VisSeg(Segment3 s, object tag)
		{
			Source = tag;
			Index = s.Index;
			Start = new Vector3(s.Start);
			End = new Vector3(s.End);
		}

		#region [Public Properties]

		/// <summary>
		/// Returns the same object as Source, which VisSegGroupList.FindByTag compares by
		/// reference.
		/// </summary>
		public object Tag
		{
			get { return Source; }
		}

		#endregion
	}

	internal class VisSegList : System.Collections.ArrayList
	{
		public VisSegList(int capacity)
			: base(capacity)
		{
		}

		public virtual void InsertItem(int index, VisSeg value)
		{
			base.Insert(index, value);
		}

		public virtual void AddItem(VisSeg value)
		{
			int i = base.Add(value);
		}

		public virtual int IndexOfItem(VisSeg value)
		{
			return base.IndexOf(value);
		}

		public virtual bool ContainsItem(VisSeg value)
		{
			return base.Contains(value);
		}

		public virtual void RemoveItem(VisSeg obj)
		{
			base.Remove(obj);
		}

		public new VisSeg this[int index]
		{
			get
			{
				return ((VisSeg)(base[index]));
			}
			set
			{
				base[index] = value;
			}
		}
	}
}
