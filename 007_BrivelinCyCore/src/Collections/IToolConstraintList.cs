/*
 * List contract for ToolConstraint items extending IToolConstraintCollection with positional get
 * and set, Add, Clear, Contains, IndexOf, Insert, Remove and RemoveAt, all typed to
 * ToolConstraint.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IToolConstraintList : IToolConstraintCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		ToolConstraint this[int index] { get; set; }
		int Add(ToolConstraint value);
		void Clear();
		bool Contains(ToolConstraint value);
		int IndexOf(ToolConstraint value);
		void Insert(int index, ToolConstraint value);
		void Remove(ToolConstraint value);
		void RemoveAt(int index);
	}
}
