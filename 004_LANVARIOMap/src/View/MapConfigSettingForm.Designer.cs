namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MapConfigSettingForm));
            this.tabControlMapSettings = new System.Windows.Forms.TabControl();
            this.tabPageMapSetting = new System.Windows.Forms.TabPage();
            this.splitContainerMapSettings = new System.Windows.Forms.SplitContainer();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.grpBoxAddDataLabels = new System.Windows.Forms.GroupBox();
            this.linkLblSelectALayerAddDataLabel1 = new System.Windows.Forms.LinkLabel();
            this.linkLblChgDispAddLayerLabel1 = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerAddDataLabel1 = new System.Windows.Forms.Label();
            this.lblChangeDispSettingAddDataLabel1 = new System.Windows.Forms.Label();
            this.linkLblSelectALayerAddDataLabel2 = new System.Windows.Forms.LinkLabel();
            this.linkLblChgDispAddLayerLabel2 = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerAddDataLabel2 = new System.Windows.Forms.Label();
            this.lblChangeDispSettingAddDataLabel2 = new System.Windows.Forms.Label();
            this.linkLblChgDispAddLayerLabel3 = new System.Windows.Forms.LinkLabel();
            this.linkLblSelectALayerAddDataLabel3 = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerAddDataLabel3 = new System.Windows.Forms.Label();
            this.lblChangeDispSettingAddDataLabel3 = new System.Windows.Forms.Label();
            this.grpBoxMapView = new System.Windows.Forms.GroupBox();
            this.radioBtnMapArea = new System.Windows.Forms.RadioButton();
            this.radioBtnCurrent = new System.Windows.Forms.RadioButton();
            this.grpBoxPieChart = new System.Windows.Forms.GroupBox();
            this.linkLblSelectALayerPieChart = new System.Windows.Forms.LinkLabel();
            this.linkLblChgDispPieChart = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerPieChart = new System.Windows.Forms.Label();
            this.lblChangeDispSettingPieChart = new System.Windows.Forms.Label();
            this.grpBoxDataFileDisplay = new System.Windows.Forms.GroupBox();
            this.radioBtnCurrentFile = new System.Windows.Forms.RadioButton();
            this.radioBtnUserDefineAssessment = new System.Windows.Forms.RadioButton();
            this.labelCurrent = new System.Windows.Forms.Label();
            this.linkLblChangeAssArea = new System.Windows.Forms.LinkLabel();
            this.radioBtnCustomArea = new System.Windows.Forms.RadioButton();
            this.linkLblSelectYourArea = new System.Windows.Forms.LinkLabel();
            this.lblCustomArea = new System.Windows.Forms.Label();
            this.grpBoxDotDensity = new System.Windows.Forms.GroupBox();
            this.linkLblSelectALayerDotDensity = new System.Windows.Forms.LinkLabel();
            this.linkLblChgDispDotDensity = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerDotDensity = new System.Windows.Forms.Label();
            this.lblChangeDispSettingDotDensity = new System.Windows.Forms.Label();
            this.grpBoxGeoBreakDown = new System.Windows.Forms.GroupBox();
            this.radioBtnCensusTract = new System.Windows.Forms.RadioButton();
            this.radioBtnCountry = new System.Windows.Forms.RadioButton();
            this.radioBtnMSA = new System.Windows.Forms.RadioButton();
            this.radioBtnState = new System.Windows.Forms.RadioButton();
            this.grpBoxThematicOverlay = new System.Windows.Forms.GroupBox();
            this.linkLblSelectALayerThematicOverlay = new System.Windows.Forms.LinkLabel();
            this.linkLblChgDispThematicOverlay = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerThematicOverlay = new System.Windows.Forms.Label();
            this.lblChangeDispSettingThematicOverlay = new System.Windows.Forms.Label();
            this.labelGeneral = new System.Windows.Forms.Label();
            this.grpBoxChooseData = new System.Windows.Forms.GroupBox();
            this.linkLblChgDispThematicShading = new System.Windows.Forms.LinkLabel();
            this.linkLblSelectALayerThematicShading = new System.Windows.Forms.LinkLabel();
            this.lblSelectALayerThematicShading = new System.Windows.Forms.Label();
            this.lblChangeDispSettingThematicShading = new System.Windows.Forms.Label();
            this.lblCustUrDis = new System.Windows.Forms.Label();
            this.selectDataLayerRangeThemeTreeControl = new TreeViewPopup();
            this.selectDataLayerOverlayTreeControl = new TreeViewPopup();
            this.TreeControlDotDensity = new TreeViewPopup();
            this.lblProperty = new System.Windows.Forms.Label();
            this.tabPageMapSaved = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.treeViewSavedMaps = new System.Windows.Forms.TreeView();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.chkUseAsTemplate = new System.Windows.Forms.CheckBox();
            this.toolTipMapConfigSetting = new System.Windows.Forms.ToolTip(this.components);
            this.assessmentAreaTreeControl = new TreeViewPopup();
            this.customAreaTreeControl = new TreeViewPopup();
            this.contextMenuStripSavedMaps = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItemCut = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.separatorToolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItemDeleteSavedMap = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemRename = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemNew = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemNewFolder = new System.Windows.Forms.ToolStripMenuItem();
            this.MenuStripCurrentFile = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.modifyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabControlMapSettings.SuspendLayout();
            this.tabPageMapSetting.SuspendLayout();
            this.splitContainerMapSettings.Panel1.SuspendLayout();
            this.splitContainerMapSettings.SuspendLayout();
            this.panel1.SuspendLayout();
            this.grpBoxAddDataLabels.SuspendLayout();
            this.grpBoxMapView.SuspendLayout();
            this.grpBoxPieChart.SuspendLayout();
            this.grpBoxDataFileDisplay.SuspendLayout();
            this.grpBoxDotDensity.SuspendLayout();
            this.grpBoxGeoBreakDown.SuspendLayout();
            this.grpBoxThematicOverlay.SuspendLayout();
            this.grpBoxChooseData.SuspendLayout();
            this.tabPageMapSaved.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.contextMenuStripSavedMaps.SuspendLayout();
            this.MenuStripCurrentFile.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControlMapSettings
            // 
            this.tabControlMapSettings.Controls.Add(this.tabPageMapSetting);
            this.tabControlMapSettings.Controls.Add(this.tabPageMapSaved);
            this.tabControlMapSettings.Location = new System.Drawing.Point(0, 1);
            this.tabControlMapSettings.Margin = new System.Windows.Forms.Padding(0);
            this.tabControlMapSettings.Name = "tabControlMapSettings";
            this.tabControlMapSettings.Padding = new System.Drawing.Point(0, 0);
            this.tabControlMapSettings.SelectedIndex = 0;
            this.tabControlMapSettings.Size = new System.Drawing.Size(583, 700);
            this.tabControlMapSettings.TabIndex = 3;
            this.tabControlMapSettings.SelectedIndexChanged += new System.EventHandler(this.tabControlMapSettings_SelectedIndexChanged);
            // 
            // tabPageMapSetting
            // 
            this.tabPageMapSetting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.tabPageMapSetting.Controls.Add(this.splitContainerMapSettings);
            this.tabPageMapSetting.Location = new System.Drawing.Point(4, 22);
            this.tabPageMapSetting.Margin = new System.Windows.Forms.Padding(0);
            this.tabPageMapSetting.Name = "tabPageMapSetting";
            this.tabPageMapSetting.Size = new System.Drawing.Size(575, 674);
            this.tabPageMapSetting.TabIndex = 0;
            this.tabPageMapSetting.Text = "Map Settings";
            this.tabPageMapSetting.UseVisualStyleBackColor = true;
            // 
            // splitContainerMapSettings
            // 
            this.splitContainerMapSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.splitContainerMapSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainerMapSettings.Location = new System.Drawing.Point(0, 0);
            this.splitContainerMapSettings.Name = "splitContainerMapSettings";
            this.splitContainerMapSettings.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainerMapSettings.Panel1
            // 
            this.splitContainerMapSettings.Panel1.AutoScroll = true;
            this.splitContainerMapSettings.Panel1.Controls.Add(this.panel1);
            this.splitContainerMapSettings.Panel1.Controls.Add(this.lblProperty);
            this.splitContainerMapSettings.Panel2Collapsed = true;
            this.splitContainerMapSettings.Size = new System.Drawing.Size(571, 670);
            this.splitContainerMapSettings.SplitterDistance = 328;
            this.splitContainerMapSettings.TabIndex = 0;
            // 
            // panel1
            // 
            this.panel1.AutoScroll = true;
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.grpBoxAddDataLabels);
            this.panel1.Controls.Add(this.grpBoxMapView);
            this.panel1.Controls.Add(this.grpBoxPieChart);
            this.panel1.Controls.Add(this.grpBoxDataFileDisplay);
            this.panel1.Controls.Add(this.grpBoxDotDensity);
            this.panel1.Controls.Add(this.grpBoxGeoBreakDown);
            this.panel1.Controls.Add(this.grpBoxThematicOverlay);
            this.panel1.Controls.Add(this.labelGeneral);
            this.panel1.Controls.Add(this.grpBoxChooseData);
            this.panel1.Controls.Add(this.lblCustUrDis);
            this.panel1.Controls.Add(this.selectDataLayerRangeThemeTreeControl);
            this.panel1.Controls.Add(this.selectDataLayerOverlayTreeControl);
            this.panel1.Controls.Add(this.TreeControlDotDensity);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(569, 668);
            this.panel1.TabIndex = 1;
            // 
            // label1
            // 
            this.label1.BackColor = System.Drawing.Color.Gray;
            this.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label1.Location = new System.Drawing.Point(0, 267);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(569, 3);
            this.label1.TabIndex = 63;
            this.label1.Text = "labelSideLegend";
            // 
            // grpBoxAddDataLabels
            // 
            this.grpBoxAddDataLabels.Controls.Add(this.linkLblSelectALayerAddDataLabel1);
            this.grpBoxAddDataLabels.Controls.Add(this.linkLblChgDispAddLayerLabel1);
            this.grpBoxAddDataLabels.Controls.Add(this.lblSelectALayerAddDataLabel1);
            this.grpBoxAddDataLabels.Controls.Add(this.lblChangeDispSettingAddDataLabel1);
            this.grpBoxAddDataLabels.Controls.Add(this.linkLblSelectALayerAddDataLabel2);
            this.grpBoxAddDataLabels.Controls.Add(this.linkLblChgDispAddLayerLabel2);
            this.grpBoxAddDataLabels.Controls.Add(this.lblSelectALayerAddDataLabel2);
            this.grpBoxAddDataLabels.Controls.Add(this.lblChangeDispSettingAddDataLabel2);
            this.grpBoxAddDataLabels.Controls.Add(this.linkLblChgDispAddLayerLabel3);
            this.grpBoxAddDataLabels.Controls.Add(this.linkLblSelectALayerAddDataLabel3);
            this.grpBoxAddDataLabels.Controls.Add(this.lblSelectALayerAddDataLabel3);
            this.grpBoxAddDataLabels.Controls.Add(this.lblChangeDispSettingAddDataLabel3);
            this.grpBoxAddDataLabels.Location = new System.Drawing.Point(25, 536);
            this.grpBoxAddDataLabels.Name = "grpBoxAddDataLabels";
            this.grpBoxAddDataLabels.Size = new System.Drawing.Size(514, 118);
            this.grpBoxAddDataLabels.TabIndex = 60;
            this.grpBoxAddDataLabels.TabStop = false;
            this.grpBoxAddDataLabels.Text = "Add Data Labels";
            // 
            // linkLblSelectALayerAddDataLabel1
            // 
            this.linkLblSelectALayerAddDataLabel1.AutoSize = true;
            this.linkLblSelectALayerAddDataLabel1.Location = new System.Drawing.Point(25, 16);
            this.linkLblSelectALayerAddDataLabel1.Name = "linkLblSelectALayerAddDataLabel1";
            this.linkLblSelectALayerAddDataLabel1.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerAddDataLabel1.Size = new System.Drawing.Size(79, 17);
            this.linkLblSelectALayerAddDataLabel1.TabIndex = 44;
            this.linkLblSelectALayerAddDataLabel1.TabStop = true;
            this.linkLblSelectALayerAddDataLabel1.Text = "Select a Layer";
            // 
            // linkLblChgDispAddLayerLabel1
            // 
            this.linkLblChgDispAddLayerLabel1.AutoSize = true;
            this.linkLblChgDispAddLayerLabel1.Location = new System.Drawing.Point(298, 16);
            this.linkLblChgDispAddLayerLabel1.Name = "linkLblChgDispAddLayerLabel1";
            this.linkLblChgDispAddLayerLabel1.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispAddLayerLabel1.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispAddLayerLabel1.TabIndex = 45;
            this.linkLblChgDispAddLayerLabel1.TabStop = true;
            this.linkLblChgDispAddLayerLabel1.Text = "Change Display Settings";
            // 
            // lblSelectALayerAddDataLabel1
            // 
            this.lblSelectALayerAddDataLabel1.AutoSize = true;
            this.lblSelectALayerAddDataLabel1.Location = new System.Drawing.Point(25, 29);
            this.lblSelectALayerAddDataLabel1.Name = "lblSelectALayerAddDataLabel1";
            this.lblSelectALayerAddDataLabel1.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerAddDataLabel1.Size = new System.Drawing.Size(133, 17);
            this.lblSelectALayerAddDataLabel1.TabIndex = 46;
            this.lblSelectALayerAddDataLabel1.Text = "Current: No layer selected";
            // 
            // lblChangeDispSettingAddDataLabel1
            // 
            this.lblChangeDispSettingAddDataLabel1.AutoSize = true;
            this.lblChangeDispSettingAddDataLabel1.Location = new System.Drawing.Point(298, 29);
            this.lblChangeDispSettingAddDataLabel1.Name = "lblChangeDispSettingAddDataLabel1";
            this.lblChangeDispSettingAddDataLabel1.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingAddDataLabel1.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingAddDataLabel1.TabIndex = 47;
            this.lblChangeDispSettingAddDataLabel1.Text = "Current: default";
            // 
            // linkLblSelectALayerAddDataLabel2
            // 
            this.linkLblSelectALayerAddDataLabel2.AutoSize = true;
            this.linkLblSelectALayerAddDataLabel2.Location = new System.Drawing.Point(25, 45);
            this.linkLblSelectALayerAddDataLabel2.Name = "linkLblSelectALayerAddDataLabel2";
            this.linkLblSelectALayerAddDataLabel2.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerAddDataLabel2.Size = new System.Drawing.Size(79, 17);
            this.linkLblSelectALayerAddDataLabel2.TabIndex = 48;
            this.linkLblSelectALayerAddDataLabel2.TabStop = true;
            this.linkLblSelectALayerAddDataLabel2.Text = "Select a Layer";
            // 
            // linkLblChgDispAddLayerLabel2
            // 
            this.linkLblChgDispAddLayerLabel2.AutoSize = true;
            this.linkLblChgDispAddLayerLabel2.Location = new System.Drawing.Point(298, 46);
            this.linkLblChgDispAddLayerLabel2.Name = "linkLblChgDispAddLayerLabel2";
            this.linkLblChgDispAddLayerLabel2.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispAddLayerLabel2.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispAddLayerLabel2.TabIndex = 49;
            this.linkLblChgDispAddLayerLabel2.TabStop = true;
            this.linkLblChgDispAddLayerLabel2.Text = "Change Display Settings";
            this.linkLblChgDispAddLayerLabel2.Visible = false;
            // 
            // lblSelectALayerAddDataLabel2
            // 
            this.lblSelectALayerAddDataLabel2.AutoSize = true;
            this.lblSelectALayerAddDataLabel2.Location = new System.Drawing.Point(25, 58);
            this.lblSelectALayerAddDataLabel2.Name = "lblSelectALayerAddDataLabel2";
            this.lblSelectALayerAddDataLabel2.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerAddDataLabel2.Size = new System.Drawing.Size(133, 17);
            this.lblSelectALayerAddDataLabel2.TabIndex = 50;
            this.lblSelectALayerAddDataLabel2.Text = "Current: No layer selected";
            // 
            // lblChangeDispSettingAddDataLabel2
            // 
            this.lblChangeDispSettingAddDataLabel2.AutoSize = true;
            this.lblChangeDispSettingAddDataLabel2.Location = new System.Drawing.Point(298, 59);
            this.lblChangeDispSettingAddDataLabel2.Name = "lblChangeDispSettingAddDataLabel2";
            this.lblChangeDispSettingAddDataLabel2.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingAddDataLabel2.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingAddDataLabel2.TabIndex = 51;
            this.lblChangeDispSettingAddDataLabel2.Text = "Current: default";
            this.lblChangeDispSettingAddDataLabel2.Visible = false;
            // 
            // linkLblChgDispAddLayerLabel3
            // 
            this.linkLblChgDispAddLayerLabel3.AutoSize = true;
            this.linkLblChgDispAddLayerLabel3.Location = new System.Drawing.Point(298, 75);
            this.linkLblChgDispAddLayerLabel3.Name = "linkLblChgDispAddLayerLabel3";
            this.linkLblChgDispAddLayerLabel3.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispAddLayerLabel3.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispAddLayerLabel3.TabIndex = 53;
            this.linkLblChgDispAddLayerLabel3.TabStop = true;
            this.linkLblChgDispAddLayerLabel3.Text = "Change Display Settings";
            this.linkLblChgDispAddLayerLabel3.Visible = false;
            // 
            // linkLblSelectALayerAddDataLabel3
            // 
            this.linkLblSelectALayerAddDataLabel3.AutoSize = true;
            this.linkLblSelectALayerAddDataLabel3.Location = new System.Drawing.Point(25, 75);
            this.linkLblSelectALayerAddDataLabel3.Name = "linkLblSelectALayerAddDataLabel3";
            this.linkLblSelectALayerAddDataLabel3.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerAddDataLabel3.Size = new System.Drawing.Size(79, 17);
            this.linkLblSelectALayerAddDataLabel3.TabIndex = 52;
            this.linkLblSelectALayerAddDataLabel3.TabStop = true;
            this.linkLblSelectALayerAddDataLabel3.Text = "Select a Layer";
            // 
            // lblSelectALayerAddDataLabel3
            // 
            this.lblSelectALayerAddDataLabel3.AutoSize = true;
            this.lblSelectALayerAddDataLabel3.Location = new System.Drawing.Point(25, 88);
            this.lblSelectALayerAddDataLabel3.Name = "lblSelectALayerAddDataLabel3";
            this.lblSelectALayerAddDataLabel3.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerAddDataLabel3.Size = new System.Drawing.Size(133, 17);
            this.lblSelectALayerAddDataLabel3.TabIndex = 54;
            this.lblSelectALayerAddDataLabel3.Text = "Current: No layer selected";
            // 
            // lblChangeDispSettingAddDataLabel3
            // 
            this.lblChangeDispSettingAddDataLabel3.AutoSize = true;
            this.lblChangeDispSettingAddDataLabel3.Location = new System.Drawing.Point(298, 88);
            this.lblChangeDispSettingAddDataLabel3.Name = "lblChangeDispSettingAddDataLabel3";
            this.lblChangeDispSettingAddDataLabel3.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingAddDataLabel3.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingAddDataLabel3.TabIndex = 55;
            this.lblChangeDispSettingAddDataLabel3.Text = "Current: default";
            this.lblChangeDispSettingAddDataLabel3.Visible = false;
            // 
            // grpBoxMapView
            // 
            this.grpBoxMapView.Controls.Add(this.radioBtnMapArea);
            this.grpBoxMapView.Controls.Add(this.radioBtnCurrent);
            this.grpBoxMapView.Location = new System.Drawing.Point(25, 214);
            this.grpBoxMapView.Margin = new System.Windows.Forms.Padding(0);
            this.grpBoxMapView.Name = "grpBoxMapView";
            this.grpBoxMapView.Padding = new System.Windows.Forms.Padding(0);
            this.grpBoxMapView.Size = new System.Drawing.Size(514, 43);
            this.grpBoxMapView.TabIndex = 21;
            this.grpBoxMapView.TabStop = false;
            this.grpBoxMapView.Text = "Map View";
            // 
            // radioBtnMapArea
            // 
            this.radioBtnMapArea.AutoSize = true;
            this.radioBtnMapArea.Location = new System.Drawing.Point(22, 13);
            this.radioBtnMapArea.Name = "radioBtnMapArea";
            this.radioBtnMapArea.Padding = new System.Windows.Forms.Padding(2);
            this.radioBtnMapArea.Size = new System.Drawing.Size(75, 21);
            this.radioBtnMapArea.TabIndex = 17;
            this.radioBtnMapArea.Text = "Map Area";
            this.radioBtnMapArea.UseVisualStyleBackColor = true;
            // 
            // radioBtnCurrent
            // 
            this.radioBtnCurrent.AutoSize = true;
            this.radioBtnCurrent.Checked = true;
            this.radioBtnCurrent.Location = new System.Drawing.Point(121, 13);
            this.radioBtnCurrent.Name = "radioBtnCurrent";
            this.radioBtnCurrent.Padding = new System.Windows.Forms.Padding(2);
            this.radioBtnCurrent.Size = new System.Drawing.Size(63, 21);
            this.radioBtnCurrent.TabIndex = 18;
            this.radioBtnCurrent.TabStop = true;
            this.radioBtnCurrent.Text = "Current";
            this.radioBtnCurrent.UseVisualStyleBackColor = true;
            // 
            // grpBoxPieChart
            // 
            this.grpBoxPieChart.Controls.Add(this.linkLblSelectALayerPieChart);
            this.grpBoxPieChart.Controls.Add(this.linkLblChgDispPieChart);
            this.grpBoxPieChart.Controls.Add(this.lblSelectALayerPieChart);
            this.grpBoxPieChart.Controls.Add(this.lblChangeDispSettingPieChart);
            this.grpBoxPieChart.Location = new System.Drawing.Point(25, 475);
            this.grpBoxPieChart.Name = "grpBoxPieChart";
            this.grpBoxPieChart.Size = new System.Drawing.Size(514, 55);
            this.grpBoxPieChart.TabIndex = 58;
            this.grpBoxPieChart.TabStop = false;
            this.grpBoxPieChart.Text = "PieChart";
            // 
            // linkLblSelectALayerPieChart
            // 
            this.linkLblSelectALayerPieChart.AutoSize = true;
            this.linkLblSelectALayerPieChart.Location = new System.Drawing.Point(25, 16);
            this.linkLblSelectALayerPieChart.Name = "linkLblSelectALayerPieChart";
            this.linkLblSelectALayerPieChart.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerPieChart.Size = new System.Drawing.Size(97, 17);
            this.linkLblSelectALayerPieChart.TabIndex = 34;
            this.linkLblSelectALayerPieChart.TabStop = true;
            this.linkLblSelectALayerPieChart.Text = "Create a Pie Chart";
            // 
            // linkLblChgDispPieChart
            // 
            this.linkLblChgDispPieChart.AutoSize = true;
            this.linkLblChgDispPieChart.Location = new System.Drawing.Point(298, 16);
            this.linkLblChgDispPieChart.Name = "linkLblChgDispPieChart";
            this.linkLblChgDispPieChart.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispPieChart.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispPieChart.TabIndex = 35;
            this.linkLblChgDispPieChart.TabStop = true;
            this.linkLblChgDispPieChart.Text = "Change Display Settings";
            // 
            // lblSelectALayerPieChart
            // 
            this.lblSelectALayerPieChart.AutoSize = true;
            this.lblSelectALayerPieChart.Location = new System.Drawing.Point(25, 29);
            this.lblSelectALayerPieChart.Name = "lblSelectALayerPieChart";
            this.lblSelectALayerPieChart.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerPieChart.Size = new System.Drawing.Size(133, 17);
            this.lblSelectALayerPieChart.TabIndex = 36;
            this.lblSelectALayerPieChart.Text = "Current: No layer selected";
            // 
            // lblChangeDispSettingPieChart
            // 
            this.lblChangeDispSettingPieChart.AutoSize = true;
            this.lblChangeDispSettingPieChart.Location = new System.Drawing.Point(298, 30);
            this.lblChangeDispSettingPieChart.Name = "lblChangeDispSettingPieChart";
            this.lblChangeDispSettingPieChart.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingPieChart.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingPieChart.TabIndex = 37;
            this.lblChangeDispSettingPieChart.Text = "Current: default";
            // 
            // grpBoxDataFileDisplay
            // 
            this.grpBoxDataFileDisplay.Controls.Add(this.radioBtnCurrentFile);
            this.grpBoxDataFileDisplay.Controls.Add(this.radioBtnUserDefineAssessment);
            this.grpBoxDataFileDisplay.Controls.Add(this.labelCurrent);
            this.grpBoxDataFileDisplay.Controls.Add(this.linkLblChangeAssArea);
            this.grpBoxDataFileDisplay.Controls.Add(this.radioBtnCustomArea);
            this.grpBoxDataFileDisplay.Controls.Add(this.linkLblSelectYourArea);
            this.grpBoxDataFileDisplay.Controls.Add(this.lblCustomArea);
            this.grpBoxDataFileDisplay.Location = new System.Drawing.Point(25, 63);
            this.grpBoxDataFileDisplay.Margin = new System.Windows.Forms.Padding(0);
            this.grpBoxDataFileDisplay.Name = "grpBoxDataFileDisplay";
            this.grpBoxDataFileDisplay.Padding = new System.Windows.Forms.Padding(0);
            this.grpBoxDataFileDisplay.Size = new System.Drawing.Size(514, 145);
            this.grpBoxDataFileDisplay.TabIndex = 20;
            this.grpBoxDataFileDisplay.TabStop = false;
            this.grpBoxDataFileDisplay.Text = "Data Files Displayed By:";
            // 
            // radioBtnCurrentFile
            // 
            this.radioBtnCurrentFile.AutoSize = true;
            this.radioBtnCurrentFile.Location = new System.Drawing.Point(22, 16);
            this.radioBtnCurrentFile.Name = "radioBtnCurrentFile";
            this.radioBtnCurrentFile.Size = new System.Drawing.Size(106, 17);
            this.radioBtnCurrentFile.TabIndex = 9;
            this.radioBtnCurrentFile.Text = "Current File Area ";
            this.radioBtnCurrentFile.UseVisualStyleBackColor = true;
            // 
            // radioBtnUserDefineAssessment
            // 
            this.radioBtnUserDefineAssessment.AutoSize = true;
            this.radioBtnUserDefineAssessment.Checked = true;
            this.radioBtnUserDefineAssessment.Location = new System.Drawing.Point(22, 37);
            this.radioBtnUserDefineAssessment.Name = "radioBtnUserDefineAssessment";
            this.radioBtnUserDefineAssessment.Size = new System.Drawing.Size(174, 17);
            this.radioBtnUserDefineAssessment.TabIndex = 10;
            this.radioBtnUserDefineAssessment.TabStop = true;
            this.radioBtnUserDefineAssessment.Text = "User Defined Assessment Area ";
            this.radioBtnUserDefineAssessment.UseVisualStyleBackColor = true;
            // 
            // labelCurrent
            // 
            this.labelCurrent.AutoSize = true;
            this.labelCurrent.Location = new System.Drawing.Point(37, 57);
            this.labelCurrent.Name = "labelCurrent";
            this.labelCurrent.Size = new System.Drawing.Size(73, 13);
            this.labelCurrent.TabIndex = 11;
            this.labelCurrent.Text = "Current: None";
            this.toolTipMapConfigSetting.SetToolTip(this.labelCurrent, "Current: None");
            // 
            // linkLblChangeAssArea
            // 
            this.linkLblChangeAssArea.AutoSize = true;
            this.linkLblChangeAssArea.Location = new System.Drawing.Point(36, 72);
            this.linkLblChangeAssArea.Name = "linkLblChangeAssArea";
            this.linkLblChangeAssArea.Size = new System.Drawing.Size(153, 13);
            this.linkLblChangeAssArea.TabIndex = 12;
            this.linkLblChangeAssArea.TabStop = true;
            this.linkLblChangeAssArea.Text = "Change Your Assessment Area";
            // 
            // radioBtnCustomArea
            // 
            this.radioBtnCustomArea.AutoSize = true;
            this.radioBtnCustomArea.Location = new System.Drawing.Point(22, 90);
            this.radioBtnCustomArea.Name = "radioBtnCustomArea";
            this.radioBtnCustomArea.Size = new System.Drawing.Size(85, 17);
            this.radioBtnCustomArea.TabIndex = 13;
            this.radioBtnCustomArea.Text = "Custom Area";
            this.radioBtnCustomArea.UseVisualStyleBackColor = true;
            // 
            // linkLblSelectYourArea
            // 
            this.linkLblSelectYourArea.AutoSize = true;
            this.linkLblSelectYourArea.Location = new System.Drawing.Point(38, 123);
            this.linkLblSelectYourArea.Name = "linkLblSelectYourArea";
            this.linkLblSelectYourArea.Size = new System.Drawing.Size(87, 13);
            this.linkLblSelectYourArea.TabIndex = 15;
            this.linkLblSelectYourArea.TabStop = true;
            this.linkLblSelectYourArea.Text = "Select Your Area";
            // 
            // lblCustomArea
            // 
            this.lblCustomArea.AutoSize = true;
            this.lblCustomArea.Location = new System.Drawing.Point(38, 108);
            this.lblCustomArea.Name = "lblCustomArea";
            this.lblCustomArea.Size = new System.Drawing.Size(73, 13);
            this.lblCustomArea.TabIndex = 14;
            this.lblCustomArea.Text = "Current: None";
            // 
            // grpBoxDotDensity
            // 
            this.grpBoxDotDensity.Controls.Add(this.linkLblSelectALayerDotDensity);
            this.grpBoxDotDensity.Controls.Add(this.linkLblChgDispDotDensity);
            this.grpBoxDotDensity.Controls.Add(this.lblSelectALayerDotDensity);
            this.grpBoxDotDensity.Controls.Add(this.lblChangeDispSettingDotDensity);
            this.grpBoxDotDensity.Location = new System.Drawing.Point(25, 414);
            this.grpBoxDotDensity.Name = "grpBoxDotDensity";
            this.grpBoxDotDensity.Size = new System.Drawing.Size(514, 55);
            this.grpBoxDotDensity.TabIndex = 57;
            this.grpBoxDotDensity.TabStop = false;
            this.grpBoxDotDensity.Text = "Dot Density";
            // 
            // linkLblSelectALayerDotDensity
            // 
            this.linkLblSelectALayerDotDensity.AutoSize = true;
            this.linkLblSelectALayerDotDensity.Location = new System.Drawing.Point(25, 16);
            this.linkLblSelectALayerDotDensity.Name = "linkLblSelectALayerDotDensity";
            this.linkLblSelectALayerDotDensity.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerDotDensity.Size = new System.Drawing.Size(79, 17);
            this.linkLblSelectALayerDotDensity.TabIndex = 29;
            this.linkLblSelectALayerDotDensity.TabStop = true;
            this.linkLblSelectALayerDotDensity.Text = "Select a Layer";
            // 
            // linkLblChgDispDotDensity
            // 
            this.linkLblChgDispDotDensity.AutoSize = true;
            this.linkLblChgDispDotDensity.Location = new System.Drawing.Point(298, 16);
            this.linkLblChgDispDotDensity.Name = "linkLblChgDispDotDensity";
            this.linkLblChgDispDotDensity.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispDotDensity.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispDotDensity.TabIndex = 30;
            this.linkLblChgDispDotDensity.TabStop = true;
            this.linkLblChgDispDotDensity.Text = "Change Display Settings";
            // 
            // lblSelectALayerDotDensity
            // 
            this.lblSelectALayerDotDensity.AutoSize = true;
            this.lblSelectALayerDotDensity.Location = new System.Drawing.Point(25, 29);
            this.lblSelectALayerDotDensity.Name = "lblSelectALayerDotDensity";
            this.lblSelectALayerDotDensity.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerDotDensity.Size = new System.Drawing.Size(133, 17);
            this.lblSelectALayerDotDensity.TabIndex = 31;
            this.lblSelectALayerDotDensity.Text = "Current: No layer selected";
            // 
            // lblChangeDispSettingDotDensity
            // 
            this.lblChangeDispSettingDotDensity.AutoSize = true;
            this.lblChangeDispSettingDotDensity.Location = new System.Drawing.Point(298, 29);
            this.lblChangeDispSettingDotDensity.Name = "lblChangeDispSettingDotDensity";
            this.lblChangeDispSettingDotDensity.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingDotDensity.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingDotDensity.TabIndex = 32;
            this.lblChangeDispSettingDotDensity.Text = "Current: default";
            // 
            // grpBoxGeoBreakDown
            // 
            this.grpBoxGeoBreakDown.Controls.Add(this.radioBtnCensusTract);
            this.grpBoxGeoBreakDown.Controls.Add(this.radioBtnCountry);
            this.grpBoxGeoBreakDown.Controls.Add(this.radioBtnMSA);
            this.grpBoxGeoBreakDown.Controls.Add(this.radioBtnState);
            this.grpBoxGeoBreakDown.Location = new System.Drawing.Point(25, 21);
            this.grpBoxGeoBreakDown.Margin = new System.Windows.Forms.Padding(0);
            this.grpBoxGeoBreakDown.Name = "grpBoxGeoBreakDown";
            this.grpBoxGeoBreakDown.Padding = new System.Windows.Forms.Padding(0);
            this.grpBoxGeoBreakDown.Size = new System.Drawing.Size(514, 36);
            this.grpBoxGeoBreakDown.TabIndex = 19;
            this.grpBoxGeoBreakDown.TabStop = false;
            this.grpBoxGeoBreakDown.Text = "Geographic Breakdown By:";
            // 
            // radioBtnCensusTract
            // 
            this.radioBtnCensusTract.AutoSize = true;
            this.radioBtnCensusTract.Checked = true;
            this.radioBtnCensusTract.Location = new System.Drawing.Point(22, 13);
            this.radioBtnCensusTract.Name = "radioBtnCensusTract";
            this.radioBtnCensusTract.Size = new System.Drawing.Size(88, 17);
            this.radioBtnCensusTract.TabIndex = 4;
            this.radioBtnCensusTract.TabStop = true;
            this.radioBtnCensusTract.Text = "Census Tract";
            this.radioBtnCensusTract.UseVisualStyleBackColor = true;
            this.radioBtnCensusTract.CheckedChanged += new System.EventHandler(this.GeographicBreakdown_CheckedChanged);
            // 
            // radioBtnCountry
            // 
            this.radioBtnCountry.AutoSize = true;
            this.radioBtnCountry.Location = new System.Drawing.Point(160, 13);
            this.radioBtnCountry.Name = "radioBtnCountry";
            this.radioBtnCountry.Size = new System.Drawing.Size(58, 17);
            this.radioBtnCountry.TabIndex = 5;
            this.radioBtnCountry.Text = "County";
            this.radioBtnCountry.UseVisualStyleBackColor = true;
            this.radioBtnCountry.CheckedChanged += new System.EventHandler(this.GeographicBreakdown_CheckedChanged);
            // 
            // radioBtnMSA
            // 
            this.radioBtnMSA.AutoSize = true;
            this.radioBtnMSA.Location = new System.Drawing.Point(288, 13);
            this.radioBtnMSA.Name = "radioBtnMSA";
            this.radioBtnMSA.Size = new System.Drawing.Size(48, 17);
            this.radioBtnMSA.TabIndex = 6;
            this.radioBtnMSA.Text = "MSA";
            this.radioBtnMSA.UseVisualStyleBackColor = true;
            this.radioBtnMSA.CheckedChanged += new System.EventHandler(this.GeographicBreakdown_CheckedChanged);
            // 
            // radioBtnState
            // 
            this.radioBtnState.AutoSize = true;
            this.radioBtnState.Location = new System.Drawing.Point(417, 13);
            this.radioBtnState.Name = "radioBtnState";
            this.radioBtnState.Size = new System.Drawing.Size(50, 17);
            this.radioBtnState.TabIndex = 7;
            this.radioBtnState.Text = "State";
            this.radioBtnState.UseVisualStyleBackColor = true;
            this.radioBtnState.CheckedChanged += new System.EventHandler(this.GeographicBreakdown_CheckedChanged);
            // 
            // grpBoxThematicOverlay
            // 
            this.grpBoxThematicOverlay.Controls.Add(this.linkLblSelectALayerThematicOverlay);
            this.grpBoxThematicOverlay.Controls.Add(this.linkLblChgDispThematicOverlay);
            this.grpBoxThematicOverlay.Controls.Add(this.lblSelectALayerThematicOverlay);
            this.grpBoxThematicOverlay.Controls.Add(this.lblChangeDispSettingThematicOverlay);
            this.grpBoxThematicOverlay.Location = new System.Drawing.Point(25, 353);
            this.grpBoxThematicOverlay.Name = "grpBoxThematicOverlay";
            this.grpBoxThematicOverlay.Size = new System.Drawing.Size(514, 55);
            this.grpBoxThematicOverlay.TabIndex = 56;
            this.grpBoxThematicOverlay.TabStop = false;
            this.grpBoxThematicOverlay.Text = "Choose Your Data: Thematic Overlay";
            // 
            // linkLblSelectALayerThematicOverlay
            // 
            this.linkLblSelectALayerThematicOverlay.AutoSize = true;
            this.linkLblSelectALayerThematicOverlay.Location = new System.Drawing.Point(25, 16);
            this.linkLblSelectALayerThematicOverlay.Name = "linkLblSelectALayerThematicOverlay";
            this.linkLblSelectALayerThematicOverlay.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerThematicOverlay.Size = new System.Drawing.Size(79, 17);
            this.linkLblSelectALayerThematicOverlay.TabIndex = 24;
            this.linkLblSelectALayerThematicOverlay.TabStop = true;
            this.linkLblSelectALayerThematicOverlay.Text = "Select a Layer";
            // 
            // linkLblChgDispThematicOverlay
            // 
            this.linkLblChgDispThematicOverlay.AutoSize = true;
            this.linkLblChgDispThematicOverlay.Location = new System.Drawing.Point(298, 16);
            this.linkLblChgDispThematicOverlay.Name = "linkLblChgDispThematicOverlay";
            this.linkLblChgDispThematicOverlay.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispThematicOverlay.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispThematicOverlay.TabIndex = 25;
            this.linkLblChgDispThematicOverlay.TabStop = true;
            this.linkLblChgDispThematicOverlay.Text = "Change Display Settings";
            // 
            // lblSelectALayerThematicOverlay
            // 
            this.lblSelectALayerThematicOverlay.AutoSize = true;
            this.lblSelectALayerThematicOverlay.Location = new System.Drawing.Point(25, 29);
            this.lblSelectALayerThematicOverlay.Name = "lblSelectALayerThematicOverlay";
            this.lblSelectALayerThematicOverlay.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerThematicOverlay.Size = new System.Drawing.Size(133, 17);
            this.lblSelectALayerThematicOverlay.TabIndex = 26;
            this.lblSelectALayerThematicOverlay.Text = "Current: No layer selected";
            // 
            // lblChangeDispSettingThematicOverlay
            // 
            this.lblChangeDispSettingThematicOverlay.AutoSize = true;
            this.lblChangeDispSettingThematicOverlay.Location = new System.Drawing.Point(298, 29);
            this.lblChangeDispSettingThematicOverlay.Name = "lblChangeDispSettingThematicOverlay";
            this.lblChangeDispSettingThematicOverlay.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingThematicOverlay.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingThematicOverlay.TabIndex = 27;
            this.lblChangeDispSettingThematicOverlay.Text = "Current: default";
            // 
            // labelGeneral
            // 
            this.labelGeneral.AutoSize = true;
            this.labelGeneral.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGeneral.Location = new System.Drawing.Point(16, 8);
            this.labelGeneral.Name = "labelGeneral";
            this.labelGeneral.Size = new System.Drawing.Size(51, 13);
            this.labelGeneral.TabIndex = 1;
            this.labelGeneral.Text = "General";
            // 
            // grpBoxChooseData
            // 
            this.grpBoxChooseData.Controls.Add(this.linkLblChgDispThematicShading);
            this.grpBoxChooseData.Controls.Add(this.linkLblSelectALayerThematicShading);
            this.grpBoxChooseData.Controls.Add(this.lblSelectALayerThematicShading);
            this.grpBoxChooseData.Controls.Add(this.lblChangeDispSettingThematicShading);
            this.grpBoxChooseData.Location = new System.Drawing.Point(25, 292);
            this.grpBoxChooseData.Name = "grpBoxChooseData";
            this.grpBoxChooseData.Size = new System.Drawing.Size(514, 55);
            this.grpBoxChooseData.TabIndex = 16;
            this.grpBoxChooseData.TabStop = false;
            this.grpBoxChooseData.Text = "Choose Your Data: Thematic Shading:";
            // 
            // linkLblChgDispThematicShading
            // 
            this.linkLblChgDispThematicShading.AutoSize = true;
            this.linkLblChgDispThematicShading.Location = new System.Drawing.Point(298, 17);
            this.linkLblChgDispThematicShading.Name = "linkLblChgDispThematicShading";
            this.linkLblChgDispThematicShading.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblChgDispThematicShading.Size = new System.Drawing.Size(126, 17);
            this.linkLblChgDispThematicShading.TabIndex = 20;
            this.linkLblChgDispThematicShading.TabStop = true;
            this.linkLblChgDispThematicShading.Text = "Change Display Settings";
            // 
            // linkLblSelectALayerThematicShading
            // 
            this.linkLblSelectALayerThematicShading.AutoSize = true;
            this.linkLblSelectALayerThematicShading.Location = new System.Drawing.Point(25, 17);
            this.linkLblSelectALayerThematicShading.Name = "linkLblSelectALayerThematicShading";
            this.linkLblSelectALayerThematicShading.Padding = new System.Windows.Forms.Padding(2);
            this.linkLblSelectALayerThematicShading.Size = new System.Drawing.Size(79, 17);
            this.linkLblSelectALayerThematicShading.TabIndex = 19;
            this.linkLblSelectALayerThematicShading.TabStop = true;
            this.linkLblSelectALayerThematicShading.Text = "Select a Layer";
            // 
            // lblSelectALayerThematicShading
            // 
            this.lblSelectALayerThematicShading.AutoSize = true;
            this.lblSelectALayerThematicShading.Location = new System.Drawing.Point(25, 30);
            this.lblSelectALayerThematicShading.Name = "lblSelectALayerThematicShading";
            this.lblSelectALayerThematicShading.Padding = new System.Windows.Forms.Padding(2);
            this.lblSelectALayerThematicShading.Size = new System.Drawing.Size(187, 17);
            this.lblSelectALayerThematicShading.TabIndex = 21;
            this.lblSelectALayerThematicShading.Text = "Current: Income as % of MSA Median";
            // 
            // lblChangeDispSettingThematicShading
            // 
            this.lblChangeDispSettingThematicShading.AutoSize = true;
            this.lblChangeDispSettingThematicShading.Location = new System.Drawing.Point(298, 30);
            this.lblChangeDispSettingThematicShading.Name = "lblChangeDispSettingThematicShading";
            this.lblChangeDispSettingThematicShading.Padding = new System.Windows.Forms.Padding(2);
            this.lblChangeDispSettingThematicShading.Size = new System.Drawing.Size(83, 17);
            this.lblChangeDispSettingThematicShading.TabIndex = 22;
            this.lblChangeDispSettingThematicShading.Text = "Current: default";
            // 
            // lblCustUrDis
            // 
            this.lblCustUrDis.AutoSize = true;
            this.lblCustUrDis.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCustUrDis.Location = new System.Drawing.Point(16, 276);
            this.lblCustUrDis.Name = "lblCustUrDis";
            this.lblCustUrDis.Size = new System.Drawing.Size(143, 13);
            this.lblCustUrDis.TabIndex = 2;
            this.lblCustUrDis.Text = "Customize Your Display ";
            // 
            // selectDataLayerRangeThemeTreeControl
            // 
            this.selectDataLayerRangeThemeTreeControl.Location = new System.Drawing.Point(25, 662);
            this.selectDataLayerRangeThemeTreeControl.Margin = new System.Windows.Forms.Padding(5);
            this.selectDataLayerRangeThemeTreeControl.Name = "selectDataLayerRangeThemeTreeControl";
            this.selectDataLayerRangeThemeTreeControl.Size = new System.Drawing.Size(328, 303);
            this.selectDataLayerRangeThemeTreeControl.TabIndex = 61;
            this.selectDataLayerRangeThemeTreeControl.Title = "Map Data";
            this.selectDataLayerRangeThemeTreeControl.TreeNodes = new Controls.TriStateTreeNode[0];
            // 
            // selectDataLayerOverlayTreeControl
            // 
            this.selectDataLayerOverlayTreeControl.Location = new System.Drawing.Point(25, 662);
            this.selectDataLayerOverlayTreeControl.Margin = new System.Windows.Forms.Padding(5);
            this.selectDataLayerOverlayTreeControl.Name = "selectDataLayerOverlayTreeControl";
            this.selectDataLayerOverlayTreeControl.Size = new System.Drawing.Size(328, 303);
            this.selectDataLayerOverlayTreeControl.TabIndex = 61;
            this.selectDataLayerOverlayTreeControl.Title = "Map Data";
            this.selectDataLayerOverlayTreeControl.TreeNodes = new Controls.TriStateTreeNode[0];
            // 
            // TreeControlDotDensity
            // 
            this.TreeControlDotDensity.Location = new System.Drawing.Point(25, 662);
            this.TreeControlDotDensity.Margin = new System.Windows.Forms.Padding(5);
            this.TreeControlDotDensity.Name = "TreeControlDotDensity";
            this.TreeControlDotDensity.Size = new System.Drawing.Size(328, 303);
            this.TreeControlDotDensity.TabIndex = 62;
            this.TreeControlDotDensity.Title = "Map Data";
            this.TreeControlDotDensity.TreeNodes = new Controls.TriStateTreeNode[0];
            // 
            // lblProperty
            // 
            this.lblProperty.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblProperty.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblProperty.Location = new System.Drawing.Point(0, 0);
            this.lblProperty.Name = "lblProperty";
            this.lblProperty.Size = new System.Drawing.Size(569, 15);
            this.lblProperty.TabIndex = 0;
            this.lblProperty.Text = "Property";
            this.lblProperty.Visible = false;
            // 
            // tabPageMapSaved
            // 
            this.tabPageMapSaved.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.tabPageMapSaved.Controls.Add(this.tableLayoutPanel1);
            this.tabPageMapSaved.Location = new System.Drawing.Point(4, 22);
            this.tabPageMapSaved.Name = "tabPageMapSaved";
            this.tabPageMapSaved.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageMapSaved.Size = new System.Drawing.Size(575, 674);
            this.tabPageMapSaved.TabIndex = 1;
            this.tabPageMapSaved.Text = "Saved Maps";
            this.tabPageMapSaved.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel1
            //             
            this.tableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.treeViewSavedMaps, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.chkUseAsTemplate, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 90.0685F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.931507F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(565, 664);
            this.tableLayoutPanel1.TabIndex = 2;                                                                                
            // 
            // treeViewSavedMaps
            // 
            this.treeViewSavedMaps.AllowDrop = true;
            this.treeViewSavedMaps.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeViewSavedMaps.FullRowSelect = true;
            this.treeViewSavedMaps.HideSelection = false;
            this.treeViewSavedMaps.ImageIndex = 7;
            this.treeViewSavedMaps.ImageList = this.imageList1;
            this.treeViewSavedMaps.Location = new System.Drawing.Point(3, 3);
            this.treeViewSavedMaps.Name = "treeViewSavedMaps";
            this.treeViewSavedMaps.SelectedImageIndex = 7;
            this.treeViewSavedMaps.Size = new System.Drawing.Size(559, 592);
            this.treeViewSavedMaps.TabIndex = 0;
            this.treeViewSavedMaps.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeViewSavedMaps_AfterLabelEdit);
            this.treeViewSavedMaps.AfterCollapse += new System.Windows.Forms.TreeViewEventHandler(this.treeViewSavedMaps_AfterCollapse);
            this.treeViewSavedMaps.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.treeViewSavedMaps_AfterExpand);
            this.treeViewSavedMaps.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.treeViewSavedMaps_NodeMouseClick);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Fuchsia;
            this.imageList1.Images.SetKeyName(0, "folder.gif");
            this.imageList1.Images.SetKeyName(1, "folder-open.gif");
            this.imageList1.Images.SetKeyName(2, "file_icon.gif");
            this.imageList1.Images.SetKeyName(3, "file.jpg");
            this.imageList1.Images.SetKeyName(4, "checkbox-calc.gif");
            this.imageList1.Images.SetKeyName(5, "checkbox-off.gif");
            this.imageList1.Images.SetKeyName(6, "checkbox-on.gif");
            this.imageList1.Images.SetKeyName(7, "images.jpg");
            this.imageList1.Images.SetKeyName(8, "radiobutton.jpg");
            this.imageList1.Images.SetKeyName(9, "RadioButton.png");
            this.imageList1.Images.SetKeyName(10, "file_document_paper_red_g38055.png");
            this.imageList1.Images.SetKeyName(11, "file_16x16.gif");
            this.imageList1.Images.SetKeyName(12, "document.png");
            this.imageList1.Images.SetKeyName(13, "uncheck2.png");
            this.imageList1.Images.SetKeyName(14, "MI_ICON_OPENWFS_16.png");
            this.imageList1.Images.SetKeyName(15, "MI_ICON_NEW_LAYOUT_16.png");

            // 
            // chkUseAsTemplate
            // 
            this.chkUseAsTemplate.AutoSize = true;
            this.chkUseAsTemplate.Location = new System.Drawing.Point(3, 601);
            this.chkUseAsTemplate.Name = "chkUseAsTemplate";
            this.chkUseAsTemplate.Size = new System.Drawing.Size(102, 17);
            this.chkUseAsTemplate.TabIndex = 1;
            this.chkUseAsTemplate.Text = "Use as template";
            this.chkUseAsTemplate.UseVisualStyleBackColor = true;
            // 
            // toolTipMapConfigSetting
            // 
            this.toolTipMapConfigSetting.ShowAlways = true;
            this.toolTipMapConfigSetting.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info;
            // 
            // assessmentAreaTreeControl
            // 
            this.assessmentAreaTreeControl.Location = new System.Drawing.Point(70, 175);
            this.assessmentAreaTreeControl.Margin = new System.Windows.Forms.Padding(5);
            this.assessmentAreaTreeControl.Name = "assessmentAreaTreeControl";
            this.assessmentAreaTreeControl.Size = new System.Drawing.Size(324, 308);
            this.assessmentAreaTreeControl.TabIndex = 16;
            this.assessmentAreaTreeControl.Title = "LANVARIO Tree Window";
            this.assessmentAreaTreeControl.TreeNodes = new Controls.TriStateTreeNode[0];
            // 
            // customAreaTreeControl
            // 
            this.customAreaTreeControl.Location = new System.Drawing.Point(70, 228);
            this.customAreaTreeControl.Margin = new System.Windows.Forms.Padding(5);
            this.customAreaTreeControl.Name = "customAreaTreeControl";
            this.customAreaTreeControl.Size = new System.Drawing.Size(324, 308);
            this.customAreaTreeControl.TabIndex = 22;
            this.customAreaTreeControl.Title = "LANVARIO Tree Window";
            this.customAreaTreeControl.TreeNodes = new Controls.TriStateTreeNode[0];
            // 
            // contextMenuStripSavedMaps
            // 
            this.contextMenuStripSavedMaps.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemCut,
            this.toolStripMenuItemPaste,
            this.separatorToolStripMenuItem1,
            this.toolStripMenuItemDeleteSavedMap,
            this.toolStripMenuItemRename,
            this.toolStripMenuItemNew});
            this.contextMenuStripSavedMaps.Name = "contextMenuStripSavedMaps";
            this.contextMenuStripSavedMaps.Size = new System.Drawing.Size(153, 142);
            // 
            // toolStripMenuItemCut
            // 
            this.toolStripMenuItemCut.Name = "toolStripMenuItemCut";
            this.toolStripMenuItemCut.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItemCut.Text = "Cut";
            this.toolStripMenuItemCut.Click += new System.EventHandler(this.toolStripMenuItemCut_Click);
            // 
            // toolStripMenuItemPaste
            // 
            this.toolStripMenuItemPaste.Name = "toolStripMenuItemPaste";
            this.toolStripMenuItemPaste.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItemPaste.Text = "Paste";
            this.toolStripMenuItemPaste.Click += new System.EventHandler(this.toolStripMenuItemPaste_Click);
            // 
            // separatorToolStripMenuItem1
            // 
            this.separatorToolStripMenuItem1.Name = "separatorToolStripMenuItem1";
            this.separatorToolStripMenuItem1.Size = new System.Drawing.Size(149, 6);
            // 
            // toolStripMenuItemDeleteSavedMap
            // 
            this.toolStripMenuItemDeleteSavedMap.Name = "toolStripMenuItemDeleteSavedMap";
            this.toolStripMenuItemDeleteSavedMap.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItemDeleteSavedMap.Text = "Delete";
            this.toolStripMenuItemDeleteSavedMap.Click += new System.EventHandler(this.toolStripMenuItemDeleteSavedMap_Click);
            // 
            // toolStripMenuItemRename
            // 
            this.toolStripMenuItemRename.Name = "toolStripMenuItemRename";
            this.toolStripMenuItemRename.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItemRename.Text = "Rename";
            this.toolStripMenuItemRename.Click += new System.EventHandler(this.toolStripMenuItemRename_Click);
            // 
            // toolStripMenuItemNew
            // 
            this.toolStripMenuItemNew.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemNewFolder});
            this.toolStripMenuItemNew.Name = "toolStripMenuItemNew";
            this.toolStripMenuItemNew.Size = new System.Drawing.Size(152, 22);
            this.toolStripMenuItemNew.Text = "New";
            // 
            // toolStripMenuItemNewFolder
            // 
            this.toolStripMenuItemNewFolder.Name = "toolStripMenuItemNewFolder";
            this.toolStripMenuItemNewFolder.Size = new System.Drawing.Size(115, 22);
            this.toolStripMenuItemNewFolder.Text = "Folder";
            this.toolStripMenuItemNewFolder.Click += new System.EventHandler(this.toolStripMenuItemNewFolder_Click);

            // 
            // MenuStripCurrentFile
            // 
            this.MenuStripCurrentFile.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.modifyToolStripMenuItem,
            this.deleteToolStripMenuItem});
            this.MenuStripCurrentFile.Name = "MenuStripCurrentFile";
            this.MenuStripCurrentFile.Size = new System.Drawing.Size(113, 48);
            // 
            // modifyToolStripMenuItem
            // 
            this.modifyToolStripMenuItem.Name = "modifyToolStripMenuItem";
            this.modifyToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            this.modifyToolStripMenuItem.Text = "Modify";
            this.modifyToolStripMenuItem.Click += new System.EventHandler(this.modifyToolStripMenuItem_Click);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            this.deleteToolStripMenuItem.Size = new System.Drawing.Size(112, 22);
            this.deleteToolStripMenuItem.Text = "Delete";
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
            // 
            // MapConfigSettingForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControlMapSettings);
            this.Controls.Add(this.assessmentAreaTreeControl);
            this.Controls.Add(this.customAreaTreeControl);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "MapConfigSettingForm";
            this.Size = new System.Drawing.Size(580, 679);
            this.Controls.SetChildIndex(this.customAreaTreeControl, 0);
            this.Controls.SetChildIndex(this.assessmentAreaTreeControl, 0);
            this.Controls.SetChildIndex(this.tabControlMapSettings, 0);
            this.tabControlMapSettings.ResumeLayout(false);
            this.tabPageMapSetting.ResumeLayout(false);
            this.splitContainerMapSettings.Panel1.ResumeLayout(false);
            this.splitContainerMapSettings.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.grpBoxAddDataLabels.ResumeLayout(false);
            this.grpBoxAddDataLabels.PerformLayout();
            this.grpBoxMapView.ResumeLayout(false);
            this.grpBoxMapView.PerformLayout();
            this.grpBoxPieChart.ResumeLayout(false);
            this.grpBoxPieChart.PerformLayout();
            this.grpBoxDataFileDisplay.ResumeLayout(false);
            this.grpBoxDataFileDisplay.PerformLayout();
            this.grpBoxDotDensity.ResumeLayout(false);
            this.grpBoxDotDensity.PerformLayout();
            this.grpBoxGeoBreakDown.ResumeLayout(false);
            this.grpBoxGeoBreakDown.PerformLayout();
            this.grpBoxThematicOverlay.ResumeLayout(false);
            this.grpBoxThematicOverlay.PerformLayout();
            this.grpBoxChooseData.ResumeLayout(false);
            this.grpBoxChooseData.PerformLayout();
            this.tabPageMapSaved.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.contextMenuStripSavedMaps.ResumeLayout(false);
            this.MenuStripCurrentFile.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
