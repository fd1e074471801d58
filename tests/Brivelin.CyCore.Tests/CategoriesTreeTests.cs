/*
 * Checks that a CategoriesTree initialized with a type list filled from the category dictionary
 * keeps that list's count when every type is checked. The count is taken before the tree sees the
 * list, and must be above zero, so the comparison means something.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class CategoriesTreeTests
    {
        [Fact]
        public void CheckAllWithEveryTypeCheckedKeepsTheTypeList()
        {
            var types = new TypeList();
            Application.CategoryDict.FillTypeList(types);
            int count = types.Count;
            Assert.True(count > 0);

            using (var tree = new CategoriesTree())
            {
                tree.Initialize(types);
                tree.CheckAll(true);
            }

            Assert.Equal(count, types.Count);
        }
    }
}
