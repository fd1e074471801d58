/*
 * Checks an auto-hide MDI child: closing it only hides it and leaves it undisposed, and closing
 * its MDI parent afterwards still succeeds.
 */
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    public class MdiChildTests
    {
        [Fact]
        public void AnAutoHideChildHidesOnItsOwnCloseAndLetsItsMdiParentClose()
        {
            using (var parent = new Form { IsMdiContainer = true })
            {
                // The second argument, true, gives the hide-on-close behaviour asserted below.
                var child = new CyBaseChild(parent, true);
                parent.Show();
                child.Show();

                child.Close();
                Assert.False(child.Visible);
                Assert.False(child.IsDisposed);

                child.Show();
                parent.Close();
                Assert.True(parent.IsDisposed);
            }
        }
    }
}
