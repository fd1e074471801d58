using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Brivelin.CyCatalog.Addresses
{
    /// <summary>
    /// Lists address entries, one row each (name, first name, company, postal code, town, phone,
    /// e-mail); Sort orders the rows by name.
    /// </summary>
    public class AdressDataInfoControl : UserControl
    {
        private readonly ListView _list = new ListView();

        public AdressDataInfoControl()
        {
            _list.Dock = DockStyle.Fill;
            _list.View = View.Details;
            _list.FullRowSelect = true;
            _list.HideSelection = false;
            foreach (string column in new[] { "Name", "FirstName", "Company", "PostalCode", "Town", "Phone", "EMail" })
                _list.Columns.Add(ResourceHelper.GetString(column), 100);
            Controls.Add(_list);
        }

        /// <summary>
        /// Shows the given entries in place of the current ones.
        /// </summary>
        public void FillList(List<AddressData> addresses)
        {
            _list.BeginUpdate();
            _list.Items.Clear();
            if (addresses != null)
            {
                foreach (AddressData data in addresses)
                {
                    ListViewItem item = new ListViewItem(new[] { data.Name, data.FirstName, data.Company, data.PostalCode, data.Town, data.Phone, data.EMail });
                    item.Tag = data;
                    _list.Items.Add(item);
                }
            }
            _list.EndUpdate();
        }

        /// <summary>
        /// Orders the rows by name.
        /// </summary>
        public void Sort()
        {
            _list.Sorting = SortOrder.Ascending;
            _list.Sort();
        }
    }
}
