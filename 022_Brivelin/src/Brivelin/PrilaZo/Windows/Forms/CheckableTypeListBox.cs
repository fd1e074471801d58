/*
 * Shows a CheckableTypeList as a checked list box, one row per entry in list order with its
 * localized type name and checked state, and copies the user's check changes back into the
 * entries. Whenever the rows are rebuilt from the list, IgnoreEvents is raised so that check
 * notifications during the rebuild are not written back into the list. Bulk operations change the
 * list first, rebuild the rows from it, then raise TypeSelectionChanged once.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.PrilaZo.Collections;

namespace Brivelin.PrilaZo.Windows.Forms
{
	/// <summary>Summary description for CheckableTypeListBox.</summary>
    [ToolboxItem(true)]
	public class CheckableTypeListBox : CheckedListBox
	{
		public CheckableTypeListBox()
		{
            // A click toggles the box at once instead of first only selecting the row.
            this.CheckOnClick = true;
		}

        #region Properties

        [Category("CheckableTypeListBox"),
         Description("Occurs when the checked-state of an item changed.")]
        public event EventHandler TypeSelectionChanged;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CheckableTypeList TypeSelection
        {
            get
            {
                return m_TypeSelection;
            }
            set
            {
                // Setting null detaches the list and clears the rows; neither this path nor
                // assigning a list raises TypeSelectionChanged.
                if (value == null )
                {
                    m_TypeSelection = null;
                    this.Items.Clear();
                    return;
                }
                m_TypeSelection = value;
                // Rows are rebuilt with IgnoreEvents raised so that the rebuild does not write
                // check states back into the list it is reading.
                IgnoreEvents = true;

                FillItemArray();
                IgnoreEvents = false;
            }
        }

        #endregion



        #region Methods

        /// <summary>SelectAll</summary>
        public void SelectAll()
        {
            // The entries are updated first and the rows rebuilt from them, so the control shows
            // the list's state; the event fires once for the whole change, not once per row.
            foreach (CheckableType entry in m_TypeSelection)
                entry.Checked = true;
            IgnoreEvents = true;

            FillItemArray();
            IgnoreEvents = false;
            FireTypeSelectionChanged(EventArgs.Empty);
        }

        /// <summary>SelectNone</summary>
        public void SelectNone()
        {
            foreach( CheckableType type in m_TypeSelection )
                type.Checked = false;

            IgnoreEvents = true;

            FillItemArray();
            IgnoreEvents = false;
            FireTypeSelectionChanged(EventArgs.Empty);
        }

        /// <summary>SelectionInvert</summary>
        public void SelectionInvert()
        {
            // Each entry flips on its own: with A checked and B unchecked beforehand, A ends
            // unchecked and B checked.
            foreach (CheckableType entry in m_TypeSelection)
                entry.Checked = !entry.Checked;

            IgnoreEvents = true;
            FillItemArray();
            IgnoreEvents = false;
            FireTypeSelectionChanged(EventArgs.Empty);
        }

        /// <summary>OnItemCheck</summary>
        protected override void OnItemCheck(ItemCheckEventArgs ice)
        {
            // The base call still raises the public ItemCheck event during a rebuild; IgnoreEvents
            // suppresses only the write-back and TypeSelectionChanged.
            base.OnItemCheck(ice);
            if( IgnoreEvents )
                return;
            ItemChecked(ice);
        }

        protected virtual void FireTypeSelectionChanged(EventArgs e)
        {
            if (this.TypeSelectionChanged != null)
                this.TypeSelectionChanged(this, e);
        }

        #endregion



        #region Private helper methods

        private void FillItemArray()
        {
            this.Items.Clear();
            foreach( CheckableType type in m_TypeSelection )
            {
                // Rows are added in list order so that row i maps to list entry i, which
                // ItemChecked relies on.
                int index = this.Items.Add(type.LocalizedTypeName, type.Checked);
            }
        }

        private void ItemChecked(ItemCheckEventArgs e)
        {
            // ItemCheck arrives before the box changes, so NewValue is used instead of the row's
            // current state; an index outside the list updates nothing, but the event is still
            // raised.
            if( e.Index >= 0 )
            {
                if( e.Index < m_TypeSelection.Count )
                {
                    m_TypeSelection[e.Index].Checked = (e.NewValue == System.Windows.Forms.CheckState.Checked);
                }
            }
            FireTypeSelectionChanged(e);
        }

        #endregion //Private helper methods


        #region MemberVariables

        private Brivelin.PrilaZo.Collections.CheckableTypeList	m_TypeSelection;
        /// <summary>
        /// True only while this class rebuilds the rows.
        /// </summary>
        private bool											IgnoreEvents;

        #endregion



    } // class CheckableTypeListBox

} // namespace Brivelin.CyUtil.Windows.Forms
