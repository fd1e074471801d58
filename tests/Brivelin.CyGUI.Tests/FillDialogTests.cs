/*
 * Tests custom hatch fills, once through the fill dialog and twice through the brush directly. The
 * dialog test puts a hatch into the global hatch database and opens the dialog modally. A timer on
 * the UI thread then finds the open dialog, checks the selector's layout, sets the option value,
 * expands the selector's tree, clicks the stored node and presses OK. After ShowDialog returns,
 * the test checks the fill's style and hatch name and looks for dark pixels in its drawing.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Drawing.CustomHatches;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    public class FillDialogTests
    {
        /// <summary>
        /// Returns every descendant control depth-first, each one before its own children, because
        /// the selector and the buttons sit at unknown depths in the dialog.
        /// </summary>
        private static IEnumerable<Control> All(Control control)
        {
            return control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }

        /// <summary>The fill dialog as the fill preview opens it: the custom hatch selector's preview, name and buttons lie
        /// apart within it; with the custom hatch style, a stored hatch picked in the selector's tree is the fill's hatch
        /// after OK, and the fill draws its lines.</summary>
        [Fact]
        public void AStoredCustomHatchPickedOnTheFillDialogIsTheFillsHatch()
        {
            CustomHatch stored = new CustomHatch { Name = "Lines 3 mm" };
            // The first line of the first design is horizontal, created, and spaced 0.003 apart,
            // so the brush has lines to draw.
            stored.CHatchDesignList[0].DAngle = 0;
            stored.CHatchDesignList[0].CHatchLineList[0].BCreate = true;
            stored.CHatchDesignList[0].CHatchLineList[0].DDistance = 0.003;
            // RootHatchCategory is non-public, so reflection reads it from the shared
            // DrawUtil.CHatchDatabase. The hatch is added to its first table and stays in that
            // shared database after the test ends.
            object root = typeof(CustomHatchDatabase).GetProperty("RootHatchCategory", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(DrawUtil.CHatchDatabase);
            ((System.Collections.IEnumerable)root).Cast<CustomHatchTable>().First().CHatchList.Add(stored);
            FillProperties fill = new FillProperties();
            bool apart = false;
            Timer user = new Timer { Interval = 50 };
            user.Tick += delegate
            {
                // A tick can fire before ShowDialog has created the form, so the handler returns
                // until the dialog is open. Stopping the timer right after that keeps the steps
                // from running a second time.
                FillPropertiesDialog dialog = System.Windows.Forms.Application.OpenForms.OfType<FillPropertiesDialog>().FirstOrDefault();
                if (dialog == null)
                    return;
                user.Stop();
                CustomHatchSelector selector = All(dialog).OfType<CustomHatchSelector>().Single();
                Control[] parts = selector.Controls.Cast<Control>().ToArray();
                // apart is true only when every child lies within the selector's client area and
                // overlaps no other child.
                apart = parts.All(p => selector.ClientRectangle.Contains(p.Bounds) && parts.All(q => q == p || !q.Bounds.IntersectsWith(p.Bounds)));
                All(dialog).OfType<UltraOptionSet>().Single().Value = 6;
                UltraDropDownButton expand = parts.OfType<UltraDropDownButton>().Single(b => b.Name == "btnClickExpand");
                expand.PerformClick();
                UltraTree tree = (UltraTree)expand.PopupControl;
                Rectangle node = tree.GetNodeByKey(stored.Name).Bounds;
                // OnMouseDown is protected, so reflection invokes it with a left click 2 pixels
                // inside the node's bounds, as a user's click would.
                typeof(Control).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(tree, new object[] { new MouseEventArgs(MouseButtons.Left, 1, node.X + 2, node.Y + 2, 0) });
                All(dialog).OfType<Button>().Single(b => b.Name == "btnOK").PerformClick();
            };
            user.Start();
            // Blocks until the tick handler presses OK, so the assertions below see the committed
            // fill.
            new FillPropertiesDialog().ShowDialog(null, fill);
            user.Dispose();

            Assert.True(apart);
            Assert.Equal(FillStyle.CustomHatch, fill.FillStyle);
            Assert.Equal(stored.Name, fill.CHatch.Name);
            using (Bitmap bitmap = new Bitmap(100, 100))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                using (Brush brush = fill.CreateBrush(new Rectangle(0, 0, 100, 100)))
                {
                    g.Clear(Color.White);
                    g.FillRectangle(brush, 0, 0, 100, 100);
                }
                // Scans column x 50 from top to bottom; one pixel with brightness below 0.5 shows
                // that hatch lines were drawn on the white background.
                Assert.Contains(Enumerable.Range(0, 100).Select(y => bitmap.GetPixel(50, y)), c => c.GetBrightness() < 0.5f);
            }
        }

        /// <summary>A custom hatch at 45° (the layer page keeps the angle in radians) fills the whole shape: its lines
        /// cross every 25-pixel cell of a 200 × 100 rectangle, the corner left of the rotated origin too.</summary>
        [Fact]
        public void ACustomHatchAt45DegreesFillsTheWholeShape()
        {
            FillProperties fill = new FillProperties { FillStyle = FillStyle.CustomHatch };
            fill.CHatch.CHatchDesignList[0].DAngle = System.Math.PI / 4;
            fill.CHatch.CHatchDesignList[0].CHatchLineList[0].BCreate = true;
            fill.CHatch.CHatchDesignList[0].CHatchLineList[0].DDistance = 0.003;
            using (Bitmap bitmap = new Bitmap(200, 100))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                using (Brush brush = fill.CreateBrush(new Rectangle(0, 0, 200, 100)))
                {
                    g.Clear(Color.White);
                    g.FillRectangle(brush, 0, 0, 200, 100);
                }
                // Cell 0 to 31 picks one of 8 × 4 cells of 25 pixels each, and i from 0 to 624
                // walks that cell's pixels. For example, cell 9 gives x 25 to 49 and y 25 to 49.
                Assert.All(Enumerable.Range(0, 32), cell => Assert.Contains(Enumerable.Range(0, 625).Select(i => bitmap.GetPixel(cell % 8 * 25 + i % 25, cell / 8 * 25 + i / 25)), c => c.GetBrightness() < 0.5f));
            }
        }

        /// <summary>A custom hatch brush is made for an area away from the origin too.</summary>
        [Fact]
        public void ACustomHatchBrushIsMadeForAnAreaAwayFromTheOrigin()
        {
            FillProperties fill = new FillProperties { FillStyle = FillStyle.CustomHatch };
            // The rectangle starts at (50, 40), so the brush must be built for an area that does
            // not touch the origin.
            using (Brush brush = fill.CreateBrush(new Rectangle(50, 40, 100, 80)))
                Assert.IsType<TextureBrush>(brush);
        }
    }
}
