// Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (a VB module): the number kept with each item of a
// list box or combo box, as VB6's ItemData. The number stays with the item object, so it moves when items are
// inserted or removed before it; an item without one gives 0.
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    [StandardModule]
    public static class Support
    {
        private static readonly ConditionalWeakTable<Control, Dictionary<object, int>> data = new ConditionalWeakTable<Control, Dictionary<object, int>>();

        private static IList<object> Items(Control c)
        {
            var list = new List<object>();
            if (c is ListBox lb) foreach (var i in lb.Items) list.Add(i);
            else if (c is ComboBox cb) foreach (var i in cb.Items) list.Add(i);
            return list;
        }

        public static void SetItemData(Control control, int index, int value)
        {
            var items = Items(control);
            if (index < 0 || index >= items.Count) throw new System.ArgumentOutOfRangeException(nameof(index));
            data.GetOrCreateValue(control)[new Key(items[index])] = value;
        }

        public static int GetItemData(Control control, int index)
        {
            var items = Items(control);
            if (index < 0 || index >= items.Count) throw new System.ArgumentOutOfRangeException(nameof(index));
            return data.TryGetValue(control, out var d) && d.TryGetValue(new Key(items[index]), out var v) ? v : 0;
        }

        /// <summary>Compares items by reference, so equal strings at two places keep their own numbers.</summary>
        private sealed class Key
        {
            private readonly object item;
            public Key(object item) { this.item = item; }
            public override bool Equals(object obj) { return obj is Key k && ReferenceEquals(k.item, item); }
            public override int GetHashCode() { return RuntimeHelpers.GetHashCode(item); }
        }
    }
}
