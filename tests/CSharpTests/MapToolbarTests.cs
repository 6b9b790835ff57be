/*
 * Puts a map control and its toolbar into one shown form, linked both ways as a host links them.
 * It then clicks tool buttons and checks the map's left-button tool, the toolbar's active tool and
 * which buttons stay enabled.
 */
using System.Windows.Forms;
using LANVARIO.Map;
using NUnit.Framework;

namespace CSharpTests
{
    // 004: the toolbar the host sets beside the map control.
    [TestFixture]
    public class MapToolbarTests
    {
        [Test]
        public void AToolButtonSetsTheMapToolAndStaysDisabledUntilAnotherIsChosen()
        {
            using (Form form = new Form())
            {
                MapControl map = new MapControl();
                MapToolbarControl toolbar = new MapToolbarControl();
                form.Controls.Add(map);
                form.Controls.Add(toolbar);
                // The toolbar and the map reference each other, and both links are set before the
                // form is shown.
                toolbar.Map = map;
                map.MapToolControl = toolbar;
                form.Show();

                ToolStrip strip = (ToolStrip)toolbar.Controls.Find("mapToolStrip", true)[0];
                ToolStripItem zoomIn = Button(strip, "ZoomIn");
                ToolStripItem select = Button(strip, "Select");

                zoomIn.PerformClick();
                Assert.AreEqual("ZoomIn", map.Map.Tools.LeftButtonTool);
                Assert.AreEqual("ZoomIn", toolbar.ToolBarManager.ActiveToolName);
                Assert.IsFalse(zoomIn.Enabled);

                select.PerformClick();
                Assert.AreEqual("Select", map.Map.Tools.LeftButtonTool);
                Assert.IsTrue(zoomIn.Enabled);
                Assert.IsFalse(select.Enabled);
            }
        }

        static ToolStripItem Button(ToolStrip strip, string tool)
        {
            foreach (ToolStripItem item in strip.Items)
            {
                // Buttons are matched on a Tag that holds the tool name, not on their text.
                // String.Equals with an object is false for an item with no tag, and null comes
                // back when nothing matches.
                if (tool.Equals(item.Tag))
                {
                    return item;
                }
            }
            return null;
        }
    }
}
