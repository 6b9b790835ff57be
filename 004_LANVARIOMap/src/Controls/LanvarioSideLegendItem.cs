/*
 * A legend entry control that shows an image in a picture box beside a caption label, which some
 * constructors hide. Each of the four constructors loads the image and text, sizes the control
 * from the image, and records ItemHeight. Each also wires double-click handlers on both the
 * picture box and the label. Those handlers raise ItemDblClick with an ItemClickEventArgs built
 * from the constructor's captured alias, text and type. LanvarioSideLegendControl.Add reads Width
 * and ItemHeight to widen and grow the legend as items are stacked. MousePressEvent forwards its
 * subscribers straight to the MouseDown events of the two child controls.
 */
using MapInfo.Geometry;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>  
    /// Legend item  
    /// </summary>  
    public class LanvarioSideLegendItem : UserControl
    {
        #region private variables

        private PictureBox pictureBoxSideLegend;
        /// <summary>
        /// The designer makes this panel invisible; the constructors only change its ColumnCount,
        /// so it plays no part in what is drawn.
        /// </summary>
        private TableLayoutPanel tableLayoutPanelSideLegend;
        private Label labelSideLegend;
        #endregion
        /// <summary>  
        /// Shows icon to display in legend  
        /// </summary>  
        public PictureBox Image => pictureBoxSideLegend;

        /// <summary>  
        /// Label that shows text near the image  
        /// </summary>  
        public Label Caption => labelSideLegend;

        /// <summary>  
        /// Item height  
        /// </summary>  
        public int ItemHeight { get; private set; }

        /// <summary>  
        /// Shows geometry type  
        /// </summary>  
        public GeometryType Type { get; private set; }

        /// <summary>  
        /// Shows name of legend item  
        /// </summary>  
        public string Alias { get; private set; }

        /// <summary>  
        /// Initialize item  
        /// </summary>  
        /// <param name="image"></param>  
        /// <param name="text"></param>  
        public LanvarioSideLegendItem(Image image, string text)
        {
            InitializeComponent();
            pictureBoxSideLegend.Image = image;
            labelSideLegend.Text = text;
            pictureBoxSideLegend.Refresh();
            tableLayoutPanelSideLegend.ColumnCount = 1;
            // Only the image is shown for this kind of item; the caption text is still kept in
            // Caption and sent with double-click events.
            labelSideLegend.Visible = false;
            this.BringToFront();


            // Both the picture and the label raise the same event, so a double click anywhere on
            // the visible content reports alike. This constructor always reports ColorMap as the
            // type and sets no Name.
            pictureBoxSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = text,
                    Type = GeometryType.ColorMap
                };

                ItemDblClick?.Invoke(this, args);
            });

            labelSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = text,
                    Type = GeometryType.ColorMap
                };

                ItemDblClick?.Invoke(this, args);
            });

            // The extra 2 pixels leave room for the designer's 1-pixel offset of the picture box.
            // The 25 pixels of extra height flow into ItemHeight: a 40x30 image gives Width 42, a
            // 40x55 picture box and ItemHeight 55.
            this.Width = pictureBoxSideLegend.Image.Width + 2;
            pictureBoxSideLegend.Width = pictureBoxSideLegend.Image.Width;
            pictureBoxSideLegend.Height = image.Height + 25;
            this.Height = pictureBoxSideLegend.Height;
            ItemHeight = this.Height;

        }

        public LanvarioSideLegendItem(Image image, string alias, string text)
        {
            InitializeComponent();
            pictureBoxSideLegend.Image = image;
            labelSideLegend.Text = text;
            pictureBoxSideLegend.Refresh();
            // Unlike the single-text constructor, height is the bare image height with no 25-pixel
            // padding. A 30-pixel-high image gives ItemHeight 30.
            this.Height = image.Height;
            ItemHeight = this.Height;
            tableLayoutPanelSideLegend.ColumnCount = 1;
            labelSideLegend.Visible = false;
            Alias = alias;

            // Name takes the display text while Alias keeps the separate key, and both are sent in
            // the event args.
            Name = text;
            this.BringToFront();
            pictureBoxSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = alias,
                    Name = text,
                    Type = GeometryType.ColorMap
                };

                ItemDblClick?.Invoke(this, args);
            });

            labelSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = alias,
                    Name = text,
                    Type = GeometryType.ColorMap
                };

                ItemDblClick?.Invoke(this, args);
            });
            // The control is 2 pixels wider than the image. The picture box is set to the exact
            // image size after the control height was already fixed.
            this.Width = pictureBoxSideLegend.Image.Width + 2;
            pictureBoxSideLegend.Width = pictureBoxSideLegend.Image.Width;
            pictureBoxSideLegend.Height = pictureBoxSideLegend.Image.Height;
        }


        /// <summary>
        /// This constructor neither hides the label nor changes the panel's columns, so the caption
        /// stays visible at its designer position. The caller's geometry type is sent instead of
        /// ColorMap.
        /// </summary>
        public LanvarioSideLegendItem(Image image, string text, GeometryType type)
        {
            InitializeComponent();
            pictureBoxSideLegend.Image = image;
            labelSideLegend.Text = text;
            pictureBoxSideLegend.Refresh();
            this.Height = image.Height;
            ItemHeight = this.Height;
            Type = type;
            Alias = text;
            this.BringToFront();
            pictureBoxSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = text,
                    Type = type
                };

                ItemDblClick?.Invoke(this, args);
            });

            labelSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = text,
                    Type = type
                };

                ItemDblClick?.Invoke(this, args);
            });

            this.Width = pictureBoxSideLegend.Image.Width + 2;
            pictureBoxSideLegend.Width = pictureBoxSideLegend.Image.Width;
            pictureBoxSideLegend.Height = pictureBoxSideLegend.Image.Height;
        }

        /// <summary>
        /// The label stays visible and is laid out to the right of a fixed 60-pixel picture column.
        /// The picture box height is left at its designer value, while the control height follows
        /// the image.
        /// </summary>
        public LanvarioSideLegendItem(Image image, string alias, string text, GeometryType type)
        {
            InitializeComponent();
            pictureBoxSideLegend.Image = image;
            labelSideLegend.Text = text;
            pictureBoxSideLegend.Refresh();
            this.Height = image.Height;
            ItemHeight = this.Height;
            Type = type;
            Alias = alias;
            Name = text;
            this.BringToFront();
            pictureBoxSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = alias,
                    Name = text,
                    Type = type
                };

                ItemDblClick?.Invoke(this, args);
            });

            labelSideLegend.MouseDoubleClick += ((object sender, MouseEventArgs ex) =>
            {
                var args = new ItemClickEventArgs
                {
                    Alias = alias,
                    Name = text,
                    Type = type
                };

                ItemDblClick?.Invoke(this, args);
            });

            pictureBoxSideLegend.Width = 60;
            pictureBoxSideLegend.Left = 0;
            labelSideLegend.Left = pictureBoxSideLegend.Width+1;
            labelSideLegend.Top = pictureBoxSideLegend.Top;
            // PreferredWidth sizes the label to fit its text on one line.
            labelSideLegend.Width = labelSideLegend.PreferredWidth;
            // The control width is 60 plus the larger of the label width and the current control
            // width, which the designer sets to 195. A 120-pixel label gives 60 + 195 = 255, and a
            // 250-pixel label gives 310.
            Width = pictureBoxSideLegend.Width + ((labelSideLegend.Width > this.Width) ? labelSideLegend.Width : this.Width);
        }

        /// <summary>  
        /// Item double click event  
        /// </summary>  
        public event OnDblClick ItemDblClick;

        /// <summary>
        /// Mouse press on the picture or the label; the sender is that picture box or label.
        /// </summary>
        public event MouseEventHandler MousePressEvent
        {
            // One delegate is attached to both children, so the sender tells which was pressed. To
            // detach it from both, pass the same delegate instance to remove.
            add
            {
                pictureBoxSideLegend.MouseDown += value;
                labelSideLegend.MouseDown += value;
            }
            remove
            {
                pictureBoxSideLegend.MouseDown -= value;
                labelSideLegend.MouseDown -= value;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>  
        /// Required designer variable.  
        /// </summary>  
        private System.ComponentModel.IContainer components = null;

        /// <summary>  
        /// Required method for Designer support - do not modify  
        /// the contents of this method with the code editor.  
        /// </summary>  
        private void InitializeComponent()
        {
            this.pictureBoxSideLegend = new System.Windows.Forms.PictureBox();
            this.tableLayoutPanelSideLegend = new System.Windows.Forms.TableLayoutPanel();
            this.labelSideLegend = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSideLegend)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBoxSideLegend
            // 
            this.pictureBoxSideLegend.BackColor = System.Drawing.Color.Transparent;
            this.pictureBoxSideLegend.Location = new System.Drawing.Point(1, 1);
            this.pictureBoxSideLegend.Margin = new System.Windows.Forms.Padding(0);
            this.pictureBoxSideLegend.Name = "pictureBoxSideLegend";
            this.pictureBoxSideLegend.Size = new System.Drawing.Size(28, 48);
            this.pictureBoxSideLegend.TabIndex = 0;
            this.pictureBoxSideLegend.TabStop = false;
            // 
            // tableLayoutPanelSideLegend
            // 
            this.tableLayoutPanelSideLegend.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.tableLayoutPanelSideLegend.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Single;
            this.tableLayoutPanelSideLegend.ColumnCount = 2;
            this.tableLayoutPanelSideLegend.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15F));
            this.tableLayoutPanelSideLegend.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 85F));
            this.tableLayoutPanelSideLegend.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelSideLegend.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelSideLegend.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanelSideLegend.Name = "tableLayoutPanelSideLegend";
            this.tableLayoutPanelSideLegend.RowCount = 1;
            this.tableLayoutPanelSideLegend.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelSideLegend.Size = new System.Drawing.Size(195, 50);
            this.tableLayoutPanelSideLegend.TabIndex = 1;
            this.tableLayoutPanelSideLegend.Visible = false;
            // 
            // labelSideLegend
            // 
            this.labelSideLegend.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSideLegend.Location = new System.Drawing.Point(33, 1);
            this.labelSideLegend.Name = "labelSideLegend";
            this.labelSideLegend.Size = new System.Drawing.Size(158, 48);
            this.labelSideLegend.TabIndex = 1;
            this.labelSideLegend.Text = "labelSideLegend";
            // 
            // LanvarioSideLegendItem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.pictureBoxSideLegend);
            this.Controls.Add(this.labelSideLegend);
            this.Controls.Add(this.tableLayoutPanelSideLegend);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "LanvarioSideLegendItem";
            this.Size = new System.Drawing.Size(195, 50);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSideLegend)).EndInit();
            this.ResumeLayout(false);


        }
        #endregion
    }
}
