namespace LANVARIO.Map
{
    partial class MapToolbarControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.openToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.arrowSelectToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.zoomInToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.zoomOutToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.panToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.labelToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.rulerToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.selectToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.selectRadiusToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.selectMarqueeToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.selectPolygonToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.unselectToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.addPointToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.pointStyleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.addLineToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.lineStyleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.addPolygonToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.polygonStyleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.addRectangleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.rectangleStyleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.addCircleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.circleStyleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.addTextToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.textStyleToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.eraseLabelToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.legendBarToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.printToolStripButton = new System.Windows.Forms.ToolStripButton();
            this._branchLocationMap = new System.Windows.Forms.ToolStripButton();
            this._assesmentAreaMaps = new System.Windows.Forms.ToolStripButton();
            this._gridAtlasMap = new System.Windows.Forms.ToolStripButton();
            this._timeIntervalMaps = new System.Windows.Forms.ToolStripButton();
            this.mapToolStrip = new System.Windows.Forms.ToolStrip();
            this.PMMmapToolStrip = new System.Windows.Forms.ToolStrip();
            this.mapToolStrip.SuspendLayout();
            this.PMMmapToolStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // openToolStripButton
            // 
            this.openToolStripButton.Name = "openToolStripButton";
            this.openToolStripButton.Tag = "Open";
            this.openToolStripButton.Text = "Refresh";
            this.openToolStripButton.ToolTipText = ConstantHelper.OPENSTRIPBUTTON_TOOLTIP;
            this.openToolStripButton.Click += new System.EventHandler(this.openToolStripButton_Click);
            // 
            // arrowSelectToolStripButton
            // 
            this.arrowSelectToolStripButton.Name = "arrowSelectToolStripButton";
            this.arrowSelectToolStripButton.Tag = ConstantHelper.ARROWSTRIPBUTTON_KEY;
            this.arrowSelectToolStripButton.Text = "Pointer";
            this.arrowSelectToolStripButton.ToolTipText = ConstantHelper.ARROWSTRIPBUTTON_TOOLTIP;
            this.arrowSelectToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // zoomInToolStripButton
            // 
            this.zoomInToolStripButton.Name = "zoomInToolStripButton";
            this.zoomInToolStripButton.Tag = ConstantHelper.ZOOMINSTRIPBUTTON_TEXT;
            this.zoomInToolStripButton.Text = "Zoom In";
            this.zoomInToolStripButton.ToolTipText = ConstantHelper.ZOOMINSTRIPBUTTON_TOOLTIP;
            this.zoomInToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // zoomOutToolStripButton
            // 
            this.zoomOutToolStripButton.Name = "zoomOutToolStripButton";
            this.zoomOutToolStripButton.Tag = ConstantHelper.ZOOMOUTSTRIPBUTTON_TEXT;
            this.zoomOutToolStripButton.Text = "Zoom Out";
            this.zoomOutToolStripButton.ToolTipText = ConstantHelper.ZOOMOUTSTRIPBUTTON_TOOLTIP;
            this.zoomOutToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // panToolStripButton
            // 
            this.panToolStripButton.Name = "panToolStripButton";
            this.panToolStripButton.Tag = "Pan";
            this.panToolStripButton.Text = "Pan";
            this.panToolStripButton.ToolTipText = ConstantHelper.PANSTRIPBUTTON_TOOLTIP;
            this.panToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // labelToolStripButton
            // 
            this.labelToolStripButton.Name = "labelToolStripButton";
            this.labelToolStripButton.Tag = "Label";
            this.labelToolStripButton.Text = "Label";
            this.labelToolStripButton.ToolTipText = ConstantHelper.LABELSTRIPBUTTON_TOOLTIP;
            this.labelToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // rulerToolStripButton
            // 
            this.rulerToolStripButton.Name = "rulerToolStripButton";
            this.rulerToolStripButton.Tag = ConstantHelper.RULERSTRIPBUTTON_KEY;
            this.rulerToolStripButton.Text = "Ruler";
            this.rulerToolStripButton.ToolTipText = ConstantHelper.RURELSTRIPBUTTON_TOOLTIP;
            this.rulerToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // selectToolStripButton
            // 
            this.selectToolStripButton.Name = "selectToolStripButton";
            this.selectToolStripButton.Tag = ConstantHelper.SELECTSTRIPBUTTON_KEY;
            this.selectToolStripButton.Text = "Select";
            this.selectToolStripButton.ToolTipText = ConstantHelper.SELECTSTRIPBUTTON_TOOLTIP;
            this.selectToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // selectRadiusToolStripButton
            // 
            this.selectRadiusToolStripButton.Name = "selectRadiusToolStripButton";
            this.selectRadiusToolStripButton.Tag = ConstantHelper.SELECTRADIUSSTRIPBUTTON_KEY;
            this.selectRadiusToolStripButton.Text = "Radius";
            this.selectRadiusToolStripButton.ToolTipText = ConstantHelper.SELECTRADIUSSTRIPBUTTON_TOOLTIP;
            this.selectRadiusToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // selectMarqueeToolStripButton
            // 
            this.selectMarqueeToolStripButton.Name = "selectMarqueeToolStripButton";
            this.selectMarqueeToolStripButton.Tag = ConstantHelper.SELECTMARQUEESTRIPBUTTON_KEY;
            this.selectMarqueeToolStripButton.Text = "Marquee";
            this.selectMarqueeToolStripButton.ToolTipText = ConstantHelper.SELECTMARQUEESTRIPBUTTON_TOOLTIP;
            this.selectMarqueeToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // selectPolygonToolStripButton
            // 
            this.selectPolygonToolStripButton.Name = "selectPolygonToolStripButton";
            this.selectPolygonToolStripButton.Tag = ConstantHelper.SELECTPOLYGONSTRIPBUTTON_KEY;
            this.selectPolygonToolStripButton.Text = "Polygon";
            this.selectPolygonToolStripButton.ToolTipText = ConstantHelper.SELECTPOLYGONSTRIPBUTTON_TOOLTIP;
            this.selectPolygonToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // unselectToolStripButton
            // 
            this.unselectToolStripButton.Name = "unselectToolStripButton";
            this.unselectToolStripButton.Tag = "Unselect";
            this.unselectToolStripButton.Text = "Unselect";
            this.unselectToolStripButton.ToolTipText = ConstantHelper.UNSELECTSTRIPBUTTON_TOOLTIP;
            this.unselectToolStripButton.Click += new System.EventHandler(this.unselectToolStripButton_Click);
            // 
            // addPointToolStripButton
            // 
            this.addPointToolStripButton.Name = "addPointToolStripButton";
            this.addPointToolStripButton.Tag = ConstantHelper.ADDPOINTSTRIPBUTTON_KEY;
            this.addPointToolStripButton.Text = "Point";
            this.addPointToolStripButton.ToolTipText = ConstantHelper.ADDPOINTSTRIPBUTTON_TOOLTIP;
            this.addPointToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // pointStyleToolStripButton
            // 
            this.pointStyleToolStripButton.Name = "pointStyleToolStripButton";
            this.pointStyleToolStripButton.Tag = ConstantHelper.ADDPOINTSTYLESTRIPBUTTON_KEY;
            this.pointStyleToolStripButton.Text = "...";
            this.pointStyleToolStripButton.ToolTipText = ConstantHelper.ADDPOINTSTRIPBUTTON_TOOLTIP;
            this.pointStyleToolStripButton.Click += new System.EventHandler(this.styleButton_Click);
            // 
            // addLineToolStripButton
            // 
            this.addLineToolStripButton.Name = "addLineToolStripButton";
            this.addLineToolStripButton.Tag = ConstantHelper.ADDLINESTRIPBUTTON_KEY;
            this.addLineToolStripButton.Text = "Line";
            this.addLineToolStripButton.ToolTipText = ConstantHelper.ADDLINESTRIPBUTTON_TOOLTIP;
            this.addLineToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // lineStyleToolStripButton
            // 
            this.lineStyleToolStripButton.Name = "lineStyleToolStripButton";
            this.lineStyleToolStripButton.Tag = ConstantHelper.ADDLINESTYLESTRIPBUTTON_KEY;
            this.lineStyleToolStripButton.Text = "...";
            this.lineStyleToolStripButton.ToolTipText = ConstantHelper.ADDLINESTRIPBUTTON_TOOLTIP;
            this.lineStyleToolStripButton.Click += new System.EventHandler(this.styleButton_Click);
            // 
            // addPolygonToolStripButton
            // 
            this.addPolygonToolStripButton.Name = "addPolygonToolStripButton";
            this.addPolygonToolStripButton.Tag = ConstantHelper.ADDPOLYGONSTRIPBUTTON_KEY;
            this.addPolygonToolStripButton.Text = "Polygon";
            this.addPolygonToolStripButton.ToolTipText = ConstantHelper.ADDPOLYGONSTRIPBUTTON_TOOLTIP;
            this.addPolygonToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // polygonStyleToolStripButton
            // 
            this.polygonStyleToolStripButton.Name = "polygonStyleToolStripButton";
            this.polygonStyleToolStripButton.Tag = ConstantHelper.ADDPOLYGONSTYLESTRIPBUTTON_KEY;
            this.polygonStyleToolStripButton.Text = "...";
            this.polygonStyleToolStripButton.ToolTipText = ConstantHelper.ADDPOLYGONSTRIPBUTTON_TOOLTIP;
            this.polygonStyleToolStripButton.Click += new System.EventHandler(this.styleButton_Click);
            // 
            // addRectangleToolStripButton
            // 
            this.addRectangleToolStripButton.Name = "addRectangleToolStripButton";
            this.addRectangleToolStripButton.Tag = ConstantHelper.ADDRECTSTRIPBUTTON_KEY;
            this.addRectangleToolStripButton.Text = "Rectangle";
            this.addRectangleToolStripButton.ToolTipText = ConstantHelper.ADDRECTSTRIPBUTTON_TOOLTIP;
            this.addRectangleToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // rectangleStyleToolStripButton
            // 
            this.rectangleStyleToolStripButton.Name = "rectangleStyleToolStripButton";
            this.rectangleStyleToolStripButton.Tag = ConstantHelper.ADDRECTSTYLESTRIPBUTTON_KEY;
            this.rectangleStyleToolStripButton.Text = "...";
            this.rectangleStyleToolStripButton.ToolTipText = ConstantHelper.ADDRECTSTRIPBUTTON_TOOLTIP;
            this.rectangleStyleToolStripButton.Click += new System.EventHandler(this.styleButton_Click);
            // 
            // addCircleToolStripButton
            // 
            this.addCircleToolStripButton.Name = "addCircleToolStripButton";
            this.addCircleToolStripButton.Tag = ConstantHelper.ADDELLIPSESTRIPBUTTON_KEY;
            this.addCircleToolStripButton.Text = "Circle";
            this.addCircleToolStripButton.ToolTipText = ConstantHelper.ADDELLIPSESTRIPBUTTON_TOOLTIP;
            this.addCircleToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // circleStyleToolStripButton
            // 
            this.circleStyleToolStripButton.Name = "circleStyleToolStripButton";
            this.circleStyleToolStripButton.Tag = ConstantHelper.ADDELLIPSESTYLESTRIPBUTTON_KEY;
            this.circleStyleToolStripButton.Text = "...";
            this.circleStyleToolStripButton.ToolTipText = ConstantHelper.ADDELLIPSESTRIPBUTTON_TOOLTIP;
            this.circleStyleToolStripButton.Click += new System.EventHandler(this.styleButton_Click);
            // 
            // addTextToolStripButton
            // 
            this.addTextToolStripButton.Name = "addTextToolStripButton";
            this.addTextToolStripButton.Tag = ConstantHelper.ADDTEXTSTRIPBUTTON_KEY;
            this.addTextToolStripButton.Text = "Text";
            this.addTextToolStripButton.ToolTipText = ConstantHelper.ADDTEXTSTRIPBUTTON_TOOLTIP;
            this.addTextToolStripButton.Click += new System.EventHandler(this.mapToolButton_Click);
            // 
            // textStyleToolStripButton
            // 
            this.textStyleToolStripButton.Name = "textStyleToolStripButton";
            this.textStyleToolStripButton.Tag = ConstantHelper.ADDTEXTSTYLESTRIPBUTTON_KEY;
            this.textStyleToolStripButton.Text = "...";
            this.textStyleToolStripButton.ToolTipText = ConstantHelper.ADDTEXTSTRIPBUTTON_TOOLTIP;
            this.textStyleToolStripButton.Click += new System.EventHandler(this.styleButton_Click);
            // 
            // eraseLabelToolStripButton
            // 
            this.eraseLabelToolStripButton.Name = "eraseLabelToolStripButton";
            this.eraseLabelToolStripButton.Tag = "EraseLabel";
            this.eraseLabelToolStripButton.Text = "Clear Labels";
            this.eraseLabelToolStripButton.ToolTipText = ConstantHelper.ERASELABELSTRIPBUTTON_TOOLTIP;
            this.eraseLabelToolStripButton.Click += new System.EventHandler(this.eraseLabelToolStripButton_Click);
            // 
            // legendBarToolStripButton
            // 
            this.legendBarToolStripButton.Name = "legendBarToolStripButton";
            this.legendBarToolStripButton.Tag = "LegendBar";
            this.legendBarToolStripButton.Text = "Legend";
            this.legendBarToolStripButton.ToolTipText = ConstantHelper.LEGENDBARSTRIPBUTTON_TOOLTIP;
            this.legendBarToolStripButton.Click += new System.EventHandler(this.legendBarToolStripButton_Click);
            // 
            // printToolStripButton
            // 
            this.printToolStripButton.Name = "printToolStripButton";
            this.printToolStripButton.Tag = "Print";
            this.printToolStripButton.Text = "Print";
            this.printToolStripButton.ToolTipText = ConstantHelper.PRINTSTRIPBUTTON_TOOLTIP;
            this.printToolStripButton.Click += new System.EventHandler(this.printToolStripButton_Click);
            // 
            // _branchLocationMap
            // 
            this._branchLocationMap.Name = "_branchLocationMap";
            this._branchLocationMap.Tag = LANVARIO.Map.PremiumMapType.Branch;
            this._branchLocationMap.Text = "Location";
            this._branchLocationMap.ToolTipText = ConstantHelper.PMM_BRANCHLOCATIONMAPS;
            this._branchLocationMap.Click += new System.EventHandler(this.pmmToolButton_Click);
            // 
            // _assesmentAreaMaps
            // 
            this._assesmentAreaMaps.Name = "_assesmentAreaMaps";
            this._assesmentAreaMaps.Tag = LANVARIO.Map.PremiumMapType.AssesmentArea;
            this._assesmentAreaMaps.Text = "Assessment Area";
            this._assesmentAreaMaps.ToolTipText = ConstantHelper.PMM_ASSESSMENTAREAMAPS;
            this._assesmentAreaMaps.Click += new System.EventHandler(this.pmmToolButton_Click);
            // 
            // _gridAtlasMap
            // 
            this._gridAtlasMap.Name = "_gridAtlasMap";
            this._gridAtlasMap.Tag = LANVARIO.Map.PremiumMapType.GridAtlas;
            this._gridAtlasMap.Text = "Grid Atlas";
            this._gridAtlasMap.ToolTipText = ConstantHelper.PMM_GRIDATLASMAPS;
            this._gridAtlasMap.Click += new System.EventHandler(this.pmmToolButton_Click);
            // 
            // _timeIntervalMaps
            // 
            this._timeIntervalMaps.Name = "_timeIntervalMaps";
            this._timeIntervalMaps.Tag = LANVARIO.Map.PremiumMapType.TimeInterval;
            this._timeIntervalMaps.Text = "Time Interval";
            this._timeIntervalMaps.ToolTipText = ConstantHelper.PMM_TIMEINTERVALMAPS;
            this._timeIntervalMaps.Click += new System.EventHandler(this.pmmToolButton_Click);
            // 
            // mapToolStrip
            // 
            this.mapToolStrip.AutoSize = false;
            this.mapToolStrip.Dock = System.Windows.Forms.DockStyle.None;
            this.mapToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.mapToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.openToolStripButton,
            this.toolStripSeparator1,
            this.arrowSelectToolStripButton,
            this.zoomInToolStripButton,
            this.zoomOutToolStripButton,
            this.panToolStripButton,
            this.labelToolStripButton,
            this.rulerToolStripButton,
            this.toolStripSeparator2,
            this.selectToolStripButton,
            this.selectRadiusToolStripButton,
            this.selectMarqueeToolStripButton,
            this.selectPolygonToolStripButton,
            this.unselectToolStripButton,
            this.toolStripSeparator3,
            this.addPointToolStripButton,
            this.pointStyleToolStripButton,
            this.addLineToolStripButton,
            this.lineStyleToolStripButton,
            this.addPolygonToolStripButton,
            this.polygonStyleToolStripButton,
            this.addRectangleToolStripButton,
            this.rectangleStyleToolStripButton,
            this.addCircleToolStripButton,
            this.circleStyleToolStripButton,
            this.addTextToolStripButton,
            this.textStyleToolStripButton,
            this.toolStripSeparator4,
            this.eraseLabelToolStripButton,
            this.legendBarToolStripButton,
            this.printToolStripButton});
            this.mapToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.mapToolStrip.Location = new System.Drawing.Point(0, 0);
            this.mapToolStrip.Name = "mapToolStrip";
            this.mapToolStrip.Size = new System.Drawing.Size(760, 25);
            this.mapToolStrip.TabIndex = 0;
            // 
            // PMMmapToolStrip
            // 
            this.PMMmapToolStrip.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.PMMmapToolStrip.AutoSize = false;
            this.PMMmapToolStrip.Dock = System.Windows.Forms.DockStyle.None;
            this.PMMmapToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.PMMmapToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._branchLocationMap,
            this._assesmentAreaMaps,
            this._gridAtlasMap,
            this._timeIntervalMaps});
            this.PMMmapToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.PMMmapToolStrip.Location = new System.Drawing.Point(760, 0);
            this.PMMmapToolStrip.Name = "PMMmapToolStrip";
            this.PMMmapToolStrip.Size = new System.Drawing.Size(240, 25);
            this.PMMmapToolStrip.TabIndex = 1;
            this.PMMmapToolStrip.Visible = false;
            // 
            // MapToolbarControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.PMMmapToolStrip);
            this.Controls.Add(this.mapToolStrip);
            this.Name = "MapToolbarControl";
            this.Size = new System.Drawing.Size(1000, 25);
            this.mapToolStrip.ResumeLayout(false);
            this.mapToolStrip.PerformLayout();
            this.PMMmapToolStrip.ResumeLayout(false);
            this.PMMmapToolStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.ToolStrip mapToolStrip;
        private System.Windows.Forms.ToolStrip PMMmapToolStrip;
        private System.Windows.Forms.ToolStripButton openToolStripButton;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton arrowSelectToolStripButton;
        private System.Windows.Forms.ToolStripButton zoomInToolStripButton;
        private System.Windows.Forms.ToolStripButton zoomOutToolStripButton;
        private System.Windows.Forms.ToolStripButton panToolStripButton;
        private System.Windows.Forms.ToolStripButton labelToolStripButton;
        private System.Windows.Forms.ToolStripButton rulerToolStripButton;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton selectToolStripButton;
        private System.Windows.Forms.ToolStripButton selectRadiusToolStripButton;
        private System.Windows.Forms.ToolStripButton selectMarqueeToolStripButton;
        private System.Windows.Forms.ToolStripButton selectPolygonToolStripButton;
        private System.Windows.Forms.ToolStripButton unselectToolStripButton;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton addPointToolStripButton;
        private System.Windows.Forms.ToolStripButton pointStyleToolStripButton;
        private System.Windows.Forms.ToolStripButton addLineToolStripButton;
        private System.Windows.Forms.ToolStripButton lineStyleToolStripButton;
        private System.Windows.Forms.ToolStripButton addPolygonToolStripButton;
        private System.Windows.Forms.ToolStripButton polygonStyleToolStripButton;
        private System.Windows.Forms.ToolStripButton addRectangleToolStripButton;
        private System.Windows.Forms.ToolStripButton rectangleStyleToolStripButton;
        private System.Windows.Forms.ToolStripButton addCircleToolStripButton;
        private System.Windows.Forms.ToolStripButton circleStyleToolStripButton;
        private System.Windows.Forms.ToolStripButton addTextToolStripButton;
        private System.Windows.Forms.ToolStripButton textStyleToolStripButton;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripButton eraseLabelToolStripButton;
        private System.Windows.Forms.ToolStripButton legendBarToolStripButton;
        private System.Windows.Forms.ToolStripButton printToolStripButton;
        private System.Windows.Forms.ToolStripButton _branchLocationMap;
        private System.Windows.Forms.ToolStripButton _assesmentAreaMaps;
        private System.Windows.Forms.ToolStripButton _gridAtlasMap;
        private System.Windows.Forms.ToolStripButton _timeIntervalMaps;
    }
}
