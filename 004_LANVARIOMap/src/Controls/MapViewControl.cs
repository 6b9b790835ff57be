/*
 * Shows a map's zoom and center in three text boxes with unit labels, and checks user edits
 * against fixed ranges. Setup copies the map's zoom, rounded center and display units into the
 * boxes. After that, ZoomValue, CenterXValue and CenterYValue parse the current box text on every
 * read. Validating handlers reject bad entries, warn, and roll the box back when it can undo.
 * Nothing in this class writes edits back to the map.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Data;
using MapInfo.Geometry;
using MapInfo.Mapping;

namespace LANVARIO.Map.Controls
{
	public class MapViewControl : System.Windows.Forms.UserControl
	{
		#region Constructor & Properties
		public MapViewControl()
		{
			InitializeComponent();
		}

		[Browsable(false)]
		public MapInfo.Mapping.Map Map
		{
			get
			{
				return _map;
			}
			set
			{
				_map=value;
			}
		}

		[Browsable(false)]
		public double ZoomValue
		{
			get
			{
				// The designer leaves the box empty, so reading this before Setup throws a
				// FormatException.
				return Double.Parse(txtZoom.Text);
			}
		}

		[Browsable(false)]
		public double CenterXValue
		{
			get
			{
				return Double.Parse(txtCenterX.Text);
			}
		}

		[Browsable(false)]
		public double CenterYValue
		{
			get
			{
				return Double.Parse(txtCenterY.Text);
			}
		}
		#endregion

		#region public methods
		public void Setup(MapInfo.Mapping.Map Map)
		{
			// A null map throws on the next line, after _map has already been replaced.
			_map = Map;
			// Always at least two integer digits and exactly two decimals, e.g. 3.456 becomes
			// "03.46".
			txtZoom.Text = String.Format("{0:00.00}",_map.Zoom.Value);
			lblZoomUnit.Text = CoordSys.DistanceUnitAbbreviation(_map.Zoom.Unit);
			// Five decimals, e.g. 12.3456789 becomes "12.34568"; ToString and Parse both use the
			// current culture.
			txtCenterX.Text = Math.Round(_map.Center.x,5).ToString();
			lblCenterXUnit.Text = CoordSys.DistanceUnitAbbreviation(_map.GetDisplayCoordSys().Units);
			txtCenterY.Text = Math.Round(_map.Center.y,5).ToString();
			lblCenterYUnit.Text = CoordSys.DistanceUnitAbbreviation(_map.GetDisplayCoordSys().Units);
		}

		#endregion

		#region Event handlers
		private void txtZoom_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			TextBox t = (TextBox)sender;
			// Both bounds are inclusive.
			if( !ValidateRangeValue(t, 0, 25000))
			{
				// Cancelling keeps focus in the box until its text passes.
				e.Cancel =true;
			}
		}

		private void txtCenterX_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			TextBox t = (TextBox)sender;
			if( !ValidateRangeValue(t, -360, 360))
			{
				e.Cancel =true;
			}
		}

		private void txtCenterY_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			TextBox t = (TextBox)sender;
			if( !ValidateRangeValue(t, -90, 90))
			{
				e.Cancel =true;
			}
		}

		/// <summary>
		/// Fails on text that doesn't parse or lies outside [min, max]; e.g. "-91" against -90..90
		/// fails.
		/// </summary>
		private bool ValidateRangeValue(TextBox txtBox, double min, double max)
		{
			double weValue=0.0;
			bool isValid = true;

			if (!double.TryParse(txtBox.Text,out weValue) 
				||  weValue < min	
				|| weValue > max )
			{
				MessageBox.Show("Please enter a valid number between "+ min.ToString() +" and "+max.ToString(),"Customize View",MessageBoxButtons.OK, MessageBoxIcon.Warning);

				if (txtBox.CanUndo)
				{
					txtBox.Undo();
					// A second TextBox Undo would redo the rejected edit, so the buffer is
					// cleared.
					txtBox.ClearUndo();
				}

				isValid = false;
			}
			return isValid;
		}
		
		#endregion

		#region Designer
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Label lblCenterYUnit;
		private System.Windows.Forms.TextBox txtCenterY;
		private System.Windows.Forms.Label lblCenterY;
		private System.Windows.Forms.Label lblCenterXUnit;
		private System.Windows.Forms.TextBox txtCenterX;
		private System.Windows.Forms.Label lblCenterX;
		private System.Windows.Forms.Label lblZoomUnit;
		private System.Windows.Forms.TextBox txtZoom;
		private System.Windows.Forms.Label lblZoom;
		
		private MapInfo.Mapping.Map _map;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.lblZoom = new System.Windows.Forms.Label();
			this.txtZoom = new System.Windows.Forms.TextBox();
			this.lblZoomUnit = new System.Windows.Forms.Label();
			this.lblCenterXUnit = new System.Windows.Forms.Label();
			this.txtCenterX = new System.Windows.Forms.TextBox();
			this.lblCenterX = new System.Windows.Forms.Label();
			this.lblCenterYUnit = new System.Windows.Forms.Label();
			this.txtCenterY = new System.Windows.Forms.TextBox();
			this.lblCenterY = new System.Windows.Forms.Label();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.lblCenterYUnit);
			this.groupBox1.Controls.Add(this.txtCenterY);
			this.groupBox1.Controls.Add(this.lblCenterY);
			this.groupBox1.Controls.Add(this.lblCenterXUnit);
			this.groupBox1.Controls.Add(this.txtCenterX);
			this.groupBox1.Controls.Add(this.lblCenterX);
			this.groupBox1.Controls.Add(this.lblZoomUnit);
			this.groupBox1.Controls.Add(this.txtZoom);
			this.groupBox1.Controls.Add(this.lblZoom);
			this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBox1.Location = new System.Drawing.Point(0, 0);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(222, 114);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Zoom To";
			// 
			// lblZoom
			// 
			this.lblZoom.AutoSize = true;
			this.lblZoom.Location = new System.Drawing.Point(28, 24);
			this.lblZoom.Name = "lblZoom";
			this.lblZoom.Size = new System.Drawing.Size(37, 13);
			this.lblZoom.TabIndex = 0;
			this.lblZoom.Text = "&Zoom:";
			// 
			// txtZoom
			// 
			this.txtZoom.Location = new System.Drawing.Point(68, 20);
			this.txtZoom.Name = "txtZoom";
			this.txtZoom.Size = new System.Drawing.Size(112, 20);
			this.txtZoom.TabIndex = 1;
			this.txtZoom.Validating += new System.ComponentModel.CancelEventHandler(this.txtZoom_Validating);
			// 
			// lblZoomUnit
			// 
			this.lblZoomUnit.AutoSize = true;
			this.lblZoomUnit.Location = new System.Drawing.Point(184, 24);
			this.lblZoomUnit.Name = "lblZoomUnit";
			this.lblZoomUnit.Size = new System.Drawing.Size(24, 13);
			this.lblZoomUnit.TabIndex = 2;
			this.lblZoomUnit.Text = "unit";
			// 
			// lblCenterXUnit
			// 
			this.lblCenterXUnit.AutoSize = true;
			this.lblCenterXUnit.Location = new System.Drawing.Point(184, 52);
			this.lblCenterXUnit.Name = "lblCenterXUnit";
			this.lblCenterXUnit.Size = new System.Drawing.Size(24, 13);
			this.lblCenterXUnit.TabIndex = 5;
			this.lblCenterXUnit.Text = "unit";
			// 
			// txtCenterX
			// 
			this.txtCenterX.Location = new System.Drawing.Point(68, 48);
			this.txtCenterX.Name = "txtCenterX";
			this.txtCenterX.Size = new System.Drawing.Size(112, 20);
			this.txtCenterX.TabIndex = 4;
			this.txtCenterX.Validating += new System.ComponentModel.CancelEventHandler(this.txtCenterX_Validating);
			// 
			// lblCenterX
			// 
			this.lblCenterX.AutoSize = true;
			this.lblCenterX.Location = new System.Drawing.Point(12, 52);
			this.lblCenterX.Name = "lblCenterX";
			this.lblCenterX.Size = new System.Drawing.Size(51, 13);
			this.lblCenterX.TabIndex = 3;
			this.lblCenterX.Text = "Center &X:";
			// 
			// lblCenterYUnit
			// 
			this.lblCenterYUnit.AutoSize = true;
			this.lblCenterYUnit.Location = new System.Drawing.Point(184, 80);
			this.lblCenterYUnit.Name = "lblCenterYUnit";
			this.lblCenterYUnit.Size = new System.Drawing.Size(24, 13);
			this.lblCenterYUnit.TabIndex = 8;
			this.lblCenterYUnit.Text = "unit";
			// 
			// txtCenterY
			// 
			this.txtCenterY.Location = new System.Drawing.Point(68, 76);
			this.txtCenterY.Name = "txtCenterY";
			this.txtCenterY.Size = new System.Drawing.Size(112, 20);
			this.txtCenterY.TabIndex = 7;
			this.txtCenterY.Validating += new System.ComponentModel.CancelEventHandler(this.txtCenterY_Validating);
			// 
			// lblCenterY
			// 
			this.lblCenterY.AutoSize = true;
			this.lblCenterY.Location = new System.Drawing.Point(12, 80);
			this.lblCenterY.Name = "lblCenterY";
			this.lblCenterY.Size = new System.Drawing.Size(51, 13);
			this.lblCenterY.TabIndex = 6;
			this.lblCenterY.Text = "Center &Y:";
			// 
			// MapViewControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBox1);
			this.Name = "MapViewControl";
			this.Size = new System.Drawing.Size(222, 114);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
		#endregion
	}
}
