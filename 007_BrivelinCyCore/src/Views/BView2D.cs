using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security.Permissions;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Views
{
	/// <summary>
	/// Represents a list of IView instances that are presented as checked/unchecked items
	/// in a ListBox and allows to retrieve this selection via the <see cref="IsSelected()"/> and
	/// <see cref="SetSelected()"/> methods.
	/// </summary>
	public class ViewSelectionList : ICopyable<ViewSelectionList>
	{
		/// <summary>
		/// Parallel lists: the entry at index i of selectionList is the checked state of the view
		/// at index i of viewList, so every add or remove must touch both.
		/// </summary>
		private readonly List<IView> viewList;
		private readonly List<bool>  selectionList;

		/// <summary>
		/// Initializes a new ViewSelectionList.
		/// </summary>
		public ViewSelectionList()
		{
			viewList      = new List<IView>();
			selectionList = new List<bool>();
		}

		/// <summary>
		/// Creates a ViewSelectionList containing views of the specified document.
		/// </summary>
		///
		/// <exception cref="BaseArgumentNullException">If the value of doc is null.</exception>
		public ViewSelectionList(Document doc, TypeList viewManTypes) : this()
		{
			// A null viewManTypes is allowed and means every view of the document is taken.
			if (doc == null) throw new BaseArgumentNullException("doc");

			foreach (IView view in doc.Views)
			{
				// With a type filter, views without a ViewMap or ViewMan are left out. A view is
				// taken if its ViewMan type equals a listed type or derives from it, and the break
				// keeps it from being added twice when several types match.
				if (viewManTypes != null)
				{
					if (view.ViewMap != null)
					{
						if (view.ViewMap.ViewMan != null)
						{
							Type viewManType = view.ViewMap.ViewMan.GetType();
							foreach (Type compareType in viewManTypes)
							{
								if (viewManType == compareType || viewManType.IsSubclassOf(compareType))
								{
									Add(view);
									break;
								}
							}
						}
					}
				}
				else
				{
					Add(view);
				}
			}
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		public ViewSelectionList(ViewSelectionList source)
		{
			// Views are shared by reference. Only the lists themselves are new, so later Add,
			// Remove or SetSelected calls on either list do not affect the other.
			viewList = new List<IView>(source.viewList.Count);
			for (int i = 0; i < source.viewList.Count; i++)
			{
				viewList.Add(source.viewList[i]);
			}

			selectionList = new List<bool>(source.selectionList.Count);
			for (int i = 0; i < source.selectionList.Count; i++)
			{
				selectionList.Add(source.selectionList[i]);
			}
		}

		/// <summary>
		/// Copy to another.
		/// </summary>
		public void CopyValuesTo(ViewSelectionList destination)
		{
			if (destination == null) throw new BaseArgumentNullException("destination");
			if (destination == this) return;

			destination.CopyValuesFrom(this);
		}

		/// <summary>
		/// Copy to another.
		/// </summary>
		public virtual void CopyValuesFrom(ViewSelectionList source)
		{
			// Self-copy returns early, because clearing first would otherwise empty the source
			// before AddRange reads it.
			if (source == null) throw new BaseArgumentNullException("source");
			if (source == this) return;

			viewList.Clear();
			selectionList.Clear();

			viewList.AddRange(source.viewList);
			selectionList.AddRange(source.selectionList);
		}

		/// <summary>
		/// Returns the number of views.
		/// </summary>
		public int Count
		{
			get
			{
				return viewList.Count;
			}
		}

		/// <summary>
		/// Returns the number of selected views.
		/// </summary>
		public int SelectionCount
		{
			get
			{
				int iSelCount = 0;
				for (int i = 0; i < viewList.Count; i++)
				{
					IView view = viewList[i];
					// Null entries are never counted, even when their flag is true, so this can be
					// lower than the number of true flags.
					if (view != null)
					{
						if (selectionList[i])
						{
							iSelCount++;
						}
					}
				}

				return iSelCount;
			}
		}

		/// <summary>
		/// Adds the specified view.
		/// </summary>
		public int Add(IView view)
		{
			viewList.Add(view);
			// New views start selected.
			selectionList.Add(true);
			return viewList.Count-1;
		}

		/// <summary>
		/// Returns true, if the specified view exists in the collection.
		/// </summary>
		public bool Contains(IView view)
		{
			return viewList.Contains(view);
		}

		/// <summary>
		/// Removes the specified view.
		/// </summary>
		public void Remove(IView view)
		{
			int iViewIndex = viewList.IndexOf(view);
			if (iViewIndex >= 0)
			{
				viewList.RemoveAt(iViewIndex);
				selectionList.RemoveAt(iViewIndex);
			}
		}

		/// <summary>
		/// Returns the view with the specified index.
		/// </summary>
		public IView GetView(int index)
		{
			if (index < 0 || index >= viewList.Count)
				throw new BaseArgumentOutOfRangeException("index: " + index);

			return viewList[index];
		}

		/// <summary>
		/// Returns true, if the view with the specified index is selected.
		/// </summary>
		public bool IsSelected(int index)
		{
			// Throws for an out-of-range index. The view-based overload below returns false for an
			// unknown view.
			if (index < 0 || index >= selectionList.Count)
				throw new BaseArgumentOutOfRangeException("index: " + index);

			return selectionList[index];
		}

		/// <summary>
		/// Returns true, if the specified view is selected.
		/// </summary>
		public bool IsSelected(IView view)
		{
			int iViewIndex = viewList.IndexOf(view);
			if (iViewIndex >= 0)
			{
				return IsSelected(iViewIndex);
			}
			return false;
		}

		/// <summary>
		/// Sets the selection state of the view with the specified index.
		/// If the index is -1, all views are affected.
		/// </summary>
		public void SetSelected(int index, bool selected)
		{
			// -1 is the only negative index that is accepted, and it sets every flag. Any other
			// out-of-range index throws.
			if (index == -1)
			{
				for (int i = 0; i < selectionList.Count; i++)
				{
					selectionList[i] = selected;
				}
			}
			else
			{
				if (index < 0 || index >= selectionList.Count)
					throw new BaseArgumentOutOfRangeException("index: " + index);

				selectionList[index] = selected;
			}
		}

		/// <summary>
		/// Sets the selection state of the specified view.
		/// </summary>
		public void SetSelected(IView view, bool selected)
		{
			// An unknown view is ignored without an error.
			int iViewIndex = viewList.IndexOf(view);
			if (iViewIndex >= 0)
			{
				SetSelected(iViewIndex, selected);
			}
		}

		/// <summary>
		/// Inverts the selection.
		/// </summary>
		public void InvertSelection()
		{
			for (int i = 0; i < selectionList.Count; i++)
			{
				selectionList[i] = !selectionList[i];
			}
		}
	}

	/// <summary>
	/// View selection list box.
	/// </summary>
	[ToolboxItem(true)]
	public class ViewSelectionListBox : CheckedListBox
	{
		private ViewSelectionList viewSelectionList;
		private bool updatingViewSelection;
		/// <summary>
		/// Backing delegate for ViewSelectionChanged. Add and remove swap it with
		/// compare-and-exchange, retrying until no other thread changed it in between, so no
		/// concurrent subscription is lost.
		/// </summary>
		private EventHandler viewSelectionChanged;

		/// <summary>
		/// Initializes a new ViewSelectionListBox.
		/// </summary>
		public ViewSelectionListBox()
		{
			// One click toggles the check box, so each click reaches OnItemCheck directly.
			CheckOnClick = true;
		}

		/// <summary>
		/// Occurs when the checked-state of an item changed.
		/// </summary>
		[Category("ViewSelectionListBox")]
		[Description("Occurs when the checked-state of an item changed.")]
		public event EventHandler ViewSelectionChanged
		{
			add
			{
				EventHandler ehOld;
				EventHandler ehDelegate = viewSelectionChanged;
				do
				{
					ehOld = ehDelegate;
					EventHandler ehNew = (EventHandler)Delegate.Combine(ehOld, value);
					ehDelegate = System.Threading.Interlocked.CompareExchange<EventHandler>(ref viewSelectionChanged, ehNew, ehOld);
				}
				while(ehDelegate != ehOld);
			}
			remove
			{
				EventHandler ehOld;
				EventHandler ehDelegate = viewSelectionChanged;
				do
				{
					ehOld = ehDelegate;
					EventHandler ehNew = (EventHandler)Delegate.Remove(ehOld, value);
					ehDelegate = System.Threading.Interlocked.CompareExchange<EventHandler>(ref viewSelectionChanged, ehNew, ehOld);
				}
				while(ehDelegate != ehOld);
			}
		}

		/// <summary>
		/// Reference to view selection list.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ViewSelectionList ViewSelection
		{
			get
			{
				return viewSelectionList;
			}
			set
			{
				// Null only clears the displayed items. The previously assigned list is kept and
				// is still used by SelectAll, SelectNone and SelectionInvert.
				if (value == null)
				{
					Items.Clear();
				}
				else
				{
					viewSelectionList = value;

					// The flag suppresses OnItemCheck while the items are rebuilt, so filling the
					// box does not write back into the list or raise ViewSelectionChanged.
					updatingViewSelection = true;
					UpdateItems();
					updatingViewSelection = false;
				}
			}
		}

		/// <summary>
		/// Select all.
		/// </summary>
		public void SelectAll()
		{
			// The list is changed first and the items are then rebuilt from it. These methods need
			// ViewSelection to have been set to a list.
			viewSelectionList.SetSelected(-1, true);

			updatingViewSelection = true;
			UpdateItems();
			updatingViewSelection = false;

			FireViewSelectionChanged(EventArgs.Empty);
		}

		/// <summary>
		/// Select none.
		/// </summary>
		public void SelectNone()
		{
			viewSelectionList.SetSelected(-1, false);

			updatingViewSelection = true;
			UpdateItems();
			updatingViewSelection = false;

			FireViewSelectionChanged(EventArgs.Empty);
		}

		/// <summary>
		/// Selection invert.
		/// </summary>
		public void SelectionInvert()
		{
			viewSelectionList.InvertSelection();

			updatingViewSelection = true;
			UpdateItems();
			updatingViewSelection = false;

			FireViewSelectionChanged(EventArgs.Empty);
		}

		/////////////////////////////////////////////////////////////////////////////
		// OnItemCheck (override of System.Windows.Forms.CheckedListBox)
		protected override void OnItemCheck(ItemCheckEventArgs ice)
		{
			base.OnItemCheck(ice);

			// Item checks caused by UpdateItems are ignored, and only user changes are forwarded.
			if (updatingViewSelection) return;

			UpdateViewSelection(ice);
		}

		/////////////////////////////////////////////////////////////////////////////
		// FireViewSelectionChanged
		/// <summary>
		/// Calls all registered delegates of the "ViewSelectionChanged" event.
		/// </summary>
		protected virtual void FireViewSelectionChanged(EventArgs e)
		{
			if (viewSelectionChanged != null)
			{
				viewSelectionChanged(this, e);
			}
		}

		/////////////////////////////////////////////////////////////////////////////
		// UpdateItems
		private void UpdateItems()
		{
			// Views that are null get no item, so item positions match list positions only while
			// the list holds no null views.
			Items.Clear();
			for (int i=0; i < viewSelectionList.Count; i++)
			{
				IView view = viewSelectionList.GetView(i);
				if (view != null)
				{
					Items.Add(view.ViewName, viewSelectionList.IsSelected(i));
				}
			}
		}

		/////////////////////////////////////////////////////////////////////////////
		// UpdateViewSelection
		private void UpdateViewSelection(ItemCheckEventArgs ice)
		{
			// ice.Index is mapped to the list index by skipping null views. NewValue holds the state being
			// applied, because ItemCheck fires before the check state changes.
			int iListIndex = -1;
			for (int iItem = -1; iItem < ice.Index; )
			{
				if (viewSelectionList.GetView(++iListIndex) != null) iItem++;
			}
			viewSelectionList.SetSelected(iListIndex, ice.NewValue == CheckState.Checked ? true : false);
			FireViewSelectionChanged(ice);
		}
	}
}
