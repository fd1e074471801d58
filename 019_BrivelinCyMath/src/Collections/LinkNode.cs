namespace Brivelin.CyMath.Collections {
	/// <summary>
	/// Represents a node of a circular doubly linked list.
	/// </summary>
	/// <typeparam name="T">Type of the stored value.</typeparam>
	internal class LinkNode<T> {
		/// <summary>
		/// Initializes a new instance of <see cref="LinkNode{T}"/> class
		/// that forms a ring of its own.
		/// </summary>
		/// <param name="value">Value stored in the node.</param>
		public LinkNode(T value) {
			this.Value = value;
			// A new node points to itself both ways, so it is a valid ring of one before any
			// insertion.
			this.previous = this.next = this;
		}

		/// <summary>
		/// Gets the next node.
		/// </summary>
		public LinkNode<T> Next {
			get {
				return this.next;
			}
		}

		/// <summary>
		/// Gets the previous node.
		/// </summary>
		public LinkNode<T> Previous {
			get {
				return this.previous;
			}
		}

		/// <summary>
		/// Removes this node from its ring.
		/// </summary>
		public void Unlink() {
			this.previous.next = this.next;
			this.next.previous = this.previous;
			// The neighbours are relinked first and this node's links are cleared afterwards. The
			// cleared links make any later traversal starting from this node fail, and the node
			// must be inserted again before reuse.
			this.previous = this.next = null;
		}

		/// <summary>
		/// Inserts <paramref name="node"/> after this node.
		/// </summary>
		/// <param name="node">Node to insert.</param>
		/// <returns>Inserted node.</returns>
		public LinkNode<T> InsertAfter(LinkNode<T> node) {
			// The node's own links are set first, then the neighbours' links, so this.next still
			// names the old neighbour when it is read. The node must not already be in a ring,
			// because its old neighbours are not updated.
			node.previous = this;
			node.next = this.next;
			this.next.previous = node;
			this.next = node;
			return node;
		}

		/// <summary>
		/// Inserts <paramref name="node"/> before this node.
		/// </summary>
		/// <param name="node">Node to insert.</param>
		/// <returns>Inserted node.</returns>
		public LinkNode<T> InsertBefore(LinkNode<T> node) {
			// Mirrors InsertAfter with the sides swapped, and the same rule applies: the node must
			// not be in another ring.
			node.next = this;
			node.previous = this.previous;
			this.previous.next = node;
			this.previous = node;
			return node;
		}

		/// <summary>
		/// Gets the number of nodes in the ring.
		/// </summary>
		/// <returns>Number of nodes.</returns>
		public int GetCount() {
			int count = 0;
			LinkNode<T> node = this;
			// The walk goes through previous links and stops on reaching this node again, so a
			// one-node ring counts 1. A ring whose links have been broken would never end.
			do {
				count++;
				node = node.previous;
			} while (!object.ReferenceEquals(node, this));
			return count;
		}

		/// <summary>
		/// Walks once around the ring.
		/// </summary>
		public void Traverse() {
			LinkNode<T> node = this;
			do {
				node = node.previous;
			} while (!object.ReferenceEquals(node, this));
		}

		/// <summary>
		/// Copies the values of the ring to <paramref name="array"/>.
		/// </summary>
		/// <param name="array">Array to copy to.</param>
		/// <param name="index">Starting array index.</param>
		public void CopyTo(T[] array, int index) {
			LinkNode<T> node = this;
			// Values are written in previous-link order starting from this node. The array needs
			// GetCount() free slots from index onward.
			do {
				array[index++] = node.Value;
				node = node.previous;
			} while (!object.ReferenceEquals(node, this));
		}

		/// <summary>
		/// Value stored in the node.
		/// </summary>
		public T Value;

		private LinkNode<T> next;
		private LinkNode<T> previous;
	}
}
