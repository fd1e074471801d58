using System;
using System.Collections;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A collection of <see cref="IORegister"/> instances.
	/// </summary>
	public class IORegisterCollection : CollectionBase
	{
		#region Constructors...

		/// <summary>
		/// Initializes a new instance of the <see cref="IORegisterCollection"/> class.
		/// </summary>
		public IORegisterCollection()
		{
		}

		#endregion

		#region Public Methods...

		/// <summary>
		/// Adds the supplied <see cref="IORegister"/> to the end of the collection.
		/// </summary>
		/// <param name="ioRegister">The <see cref="IORegister"/> to be added to the end of the collection.</param>
		/// <returns>Returns the position into which the new element was inserted.</returns>
		/// <exception cref="BaseArgumentNullException">If <paramref name="ioRegister"/> is a null reference.</exception>
		public int Add(IORegister ioRegister)
		{
			if (ioRegister == null)
			{
				throw new BaseArgumentNullException("ioRegister");
			}

			return (this.List.Add(ioRegister));
		}

		/// <summary>
		/// Copies the elements of the supplied array to the end of the collection.
		/// </summary>
		/// <param name="descriptions">An array of <see cref="IORegister"/> instances.</param>
		/// <exception cref="BaseArgumentNullException">If <paramref name="descriptions"/> is a null reference.</exception>
		public void AddRange(IORegister[] descriptions)
		{
			if (descriptions == null)
			{
				throw new BaseArgumentNullException("ioRegisters");
			}

			for (int i = 0; i < descriptions.Length; i++)
			{
				int dummmyIndex = this.Add(descriptions[i]);
			}
		}

		/// <summary>
		/// Adds the supplied <see cref="IORegisterCollection"/> to the end of the collection.
		/// </summary>
		/// <param name="descriptions">The <see cref="IORegisterCollection"/> to be added to the end of the collection.</param>
		/// <exception cref="BaseArgumentNullException">If <paramref name="descriptions"/> is a null reference.</exception>
		public void Add(IORegisterCollection descriptions)
		{
			if (descriptions == null)
			{
				throw new BaseArgumentNullException("ioRegisters");
			}

			for (int i = 0; i < descriptions.Count; i++)
			{
				int dummyIndex = this.Add(descriptions[i]);
			}
		}

		/// <summary>
		/// Inserts <see cref="IORegister"/> into the collection at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index where the <see cref="IORegister"/> should be inserted.</param>
		/// <param name="ioRegister">The <see cref="IORegister"/> to insert.</param>
		/// <exception cref="System.ArgumentOutOfRangeException">If <paramref name="index"/> is less than zero.<br></br>-or-<paramref name="index"/> is equal to or greater than <see cref="System.Collections.CollectionBase.Count"/>.</exception>
		/// <exception cref="BaseArgumentNullException">If <paramref name="ioRegister"/> is a null reference.</exception>
		public void Insert(int index, IORegister ioRegister)
		{
			if (ioRegister == null)
			{
				throw new BaseArgumentNullException("ioRegister");
			}

			this.List.Insert(index, ioRegister);
		}

		/// <summary>
		/// Returns <see langword="true"/> if the <see cref="IORegister"/> exists in the collection; otherwise, <see langword="false"/>.
		/// </summary>
		/// <param name="ioRegister">The <see cref="IORegister"/> to locate in the collection.</param>
		/// <returns>Returns <see langword="true"/> if the <see cref="IORegister"/> exists in the collection; otherwise, <see langword="false"/>.</returns>
		/// <exception cref="BaseArgumentNullException">If <paramref name="ioRegister"/> is a null reference.</exception>
		public bool Contains(IORegister ioRegister)
		{
			if (ioRegister == null)
			{
				throw new BaseArgumentNullException("ioRegister");
			}

			return (this.IndexOf(ioRegister) != -1);
		}

		/// <summary>
		/// Returns the zero-based index of the specified <see cref="IORegister"/>..
		/// </summary>
		/// <param name="ioRegister">The <see cref="IORegister"/> to locate in the collection.</param>
		/// <returns>Returns zero-based index of the <see cref="IORegister"/> instance, or -1 if the object was not found.</returns>
		/// <exception cref="BaseArgumentNullException">If <paramref name="ioRegister"/> is a null reference.</exception>
		public int IndexOf(IORegister ioRegister)
		{
			if (ioRegister == null)
			{
				throw new BaseArgumentNullException("ioRegister");
			}

			// Get the collection index of the element...
			for (int i = 0; i < this.Count; i++)
			{
				if (this[i] == ioRegister)
				{
					return i;
				}
			}

			// Not found...
			return -1;
		}

		/// <summary>
		/// Removes the supplied <see cref="IORegister"/> from the collection.
		/// </summary>
		/// <param name="ioRegister">A <see cref="IORegister"/> representing the item to remove.</param>
		/// <exception cref="BaseArgumentNullException">If <paramref name="ioRegister"/> is a null reference.</exception>
		public void Remove(IORegister ioRegister)
		{
			if (ioRegister == null)
			{
				throw new BaseArgumentNullException("ioRegister");
			}

			this.List.Remove(ioRegister);
		}

		#endregion

		#region Public Indexers...

		/// <summary>
		/// The <see cref="IORegister"/> instance at the specified <param ref="fileType">CyFileType</param>.
		/// </summary>
		public virtual IORegister this[CyFileType fileType]
		{
			get
			{
				int index = (int)fileType;
				if (index >= 0 && index < this.List.Count)
				{
					IORegister ioRegister = this.List[index] as IORegister;
					if (ioRegister != null)
					{
						if (ioRegister.FileType == fileType)
						{
							return ioRegister;
						}
					}
				}

				// The types after Unknown (0x62) are added in order but don't sit at their value.
				foreach (IORegister register in this.List)
					if (register.FileType == fileType) return register;
				return null;
			}
		}

		/// <summary>
		/// The <see cref="IORegister"/> instance at the specified <param ref="customID"/>.
		/// </summary>
		public virtual IORegister this[int customID]
		{
			get
			{
				if (customID >= 0 && customID < this.List.Count)
				{
					return this.List[customID] as IORegister;
				}

				return null;
			}
		}
		#endregion
	}
}
