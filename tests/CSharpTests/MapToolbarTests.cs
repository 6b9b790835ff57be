using System.Windows.Forms;
using LANVARIO.Map;
using LANVARIO.Map.View;
using NUnit.Framework;

namespace CSharpTests
{
    // 004: the map control as its designer part builds it, the toolbar the host sets beside it,
    // and the image lists the tree designers read from their resources.
    [TestFixture]
    public class MapToolbarTests
    {
        [Test]
        public void TheMapControlBuildsItsArrowSelectAndRulerToolsFromItsCursors()
        {
            using (MapControl map = new MapControl())
            {
                // The constructor adds both tools last; a failure anywhere before is swallowed
                // and leaves them out.
                Assert.IsTrue(map.Map.Tools.ContainsKey("ArrowSelect"));
                Assert.IsTrue(map.Map.Tools.ContainsKey("Ruler"));
                Assert.IsFalse(map.GridAtlas.Visible);
            }
        }

        [Test]
        public void AToolButtonSetsTheMapToolAndStaysDisabledUntilAnotherIsChosen()
        {
            using (Form form = new Form())
            {
                MapControl map = new MapControl();
                MapToolbarControl toolbar = new MapToolbarControl();
                form.Controls.Add(map);
                form.Controls.Add(toolbar);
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

        [Test]
        public void TheLayerTreeImageListHoldsTheCheckBoxImagesItsTreeUses()
        {
            using (TreeViewPopup popup = new TreeViewPopup())
            {
                // Indexes 4 to 6 are the tri-state check boxes, 7 the node image.
                Assert.AreEqual(10, popup.Tree.ImageList.Images.Count);
                Assert.AreEqual("checkbox-on.gif", popup.Tree.ImageList.Images.Keys[popup.Tree.CheckedImageIndex]);
            }
        }

        static ToolStripItem Button(ToolStrip strip, string tool)
        {
            foreach (ToolStripItem item in strip.Items)
            {
                if (tool.Equals(item.Tag))
                {
                    return item;
                }
            }
            return null;
        }
    }
}
