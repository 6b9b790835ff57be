/*
 * Edits a dot density theme's value per dot, dot size and dot color. Setup keeps the theme and
 * copies its values into the text box, radio buttons and color panel, with _bInitialized false so
 * the change handlers ignore those updates. After Setup, each handler writes the user's change
 * straight into the kept theme object. A validated value-per-dot change also raises
 * ValuePerDotChanged for the host. ApplyControls applies the kept theme onto a target theme, and
 * numeric input errors become localized messages.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
	public class ModifyDotDensityThemeControl : System.Windows.Forms.UserControl
	{
		private MapInfo.Windows.Controls.Label labelDot;
		private MapInfo.Windows.Controls.NumericTextBox numericTextBoxUnits;
		private MapInfo.Windows.Controls.Label labelUnits;
		private MapInfo.Windows.Controls.GroupBox groupBoxDotSize;
		private MapInfo.Windows.Controls.RadioButton radioButtonSmall;
		private MapInfo.Windows.Controls.RadioButton radioButtonLarge;
		private System.ComponentModel.Container components = null;
		private MapInfo.Windows.Controls.ColorPanel colorPanelDotColor;
		/// <summary>
		/// The theme held since Setup; the handlers modify this object directly, so it already
		/// carries every edit before ApplyControls runs.
		/// </summary>
		private DotDensityTheme _themeDotDensity = null;
		/// <summary>
		/// False until Setup finishes, so after the parameterless constructor every handler returns
		/// early and never touches the null theme.
		/// </summary>
		private bool _bInitialized = false;

		/// <summary>
		/// Shared by all instances and loaded by the first Setup call; HandleControlError reads it,
		/// so it needs Setup to have run in some instance.
		/// </summary>
		private static MapInfo.Windows.Resources _resources = null;

		// Encapsulating Event for changing Dots Per Value labels on the control. 
		public event DelegateValuePerDotChanged ValuePerDotChanged;


		public ModifyDotDensityThemeControl()
		{
			InitializeComponent();
		}
		public ModifyDotDensityThemeControl(DotDensityTheme theme)
		{
			InitializeComponent();
			Setup(theme);

		}

		/// <summary>
		/// Intialize the control with the parameters of the theme.
		/// </summary>
		/// <param name="theme">Theme whose modify control is being done</param>

		public void Setup(DotDensityTheme theme)
		{
            _themeDotDensity = theme;
            if (_resources == null)
			{
				_resources = MapInfo.Windows.Resources.GetResources();
			}
            // Cleared first because setting Text, Checked and SelectedColor below can raise the
            // handlers, which would otherwise write the values back into the theme.
            _bInitialized = false;

            double valuePerDot = _themeDotDensity.ValuePerDot;
            // "R" formats the value in full in the current culture, e.g. 1234.5 shows as
            // "1234.5", so the Validated handler parses back the same value with the same
            // culture.
            numericTextBoxUnits.Text = valuePerDot.ToString("R");

            // Small is the default; only DotDensitySize.Large switches the buttons, so any other
            // size shows as Small.
            radioButtonSmall.Checked = true;
            radioButtonLarge.Checked = false;
			
            if (_themeDotDensity.DotSize == DotDensitySize.Large)
            {
                radioButtonSmall.Checked = false;
                radioButtonLarge.Checked = true;
            }

            colorPanelDotColor.SelectedColor = _themeDotDensity.DotColor;
            // From here on, user changes flow into the theme.
            _bInitialized = true;
		}
		

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ModifyDotDensityThemeControl));
			this.labelDot = new MapInfo.Windows.Controls.Label();
			this.numericTextBoxUnits = new MapInfo.Windows.Controls.NumericTextBox();
			this.labelUnits = new MapInfo.Windows.Controls.Label();
			this.groupBoxDotSize = new MapInfo.Windows.Controls.GroupBox();
			this.radioButtonLarge = new MapInfo.Windows.Controls.RadioButton();
			this.radioButtonSmall = new MapInfo.Windows.Controls.RadioButton();
			this.colorPanelDotColor = new MapInfo.Windows.Controls.ColorPanel();
			this.groupBoxDotSize.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelDot
			// 
			resources.ApplyResources(this.labelDot, "labelDot");
			this.labelDot.Name = "labelDot";
			// 
			// numericTextBoxUnits
			// 
			this.numericTextBoxUnits.AllowBlank = false;
			this.numericTextBoxUnits.AllowNegative = true;
			this.numericTextBoxUnits.AllowZero = true;
			this.numericTextBoxUnits.ErrorMsg = "";
			this.numericTextBoxUnits.IsValid = true;
			resources.ApplyResources(this.numericTextBoxUnits, "numericTextBoxUnits");
			this.numericTextBoxUnits.MaxValue = 0;
			this.numericTextBoxUnits.MinValue = 0;
			this.numericTextBoxUnits.Name = "numericTextBoxUnits";
			this.numericTextBoxUnits.UseMinMaxRange = false;
			this.numericTextBoxUnits.ControlError += new MapInfo.Windows.Controls.ControlErrorEventHandler(this.numericTextBoxUnits_ControlError);
			this.numericTextBoxUnits.Validated += new System.EventHandler(this.numericTextBoxUnits_Validated);
			// 
			// labelUnits
			// 
			resources.ApplyResources(this.labelUnits, "labelUnits");
			this.labelUnits.Name = "labelUnits";
			// 
			// groupBoxDotSize
			// 
			this.groupBoxDotSize.Controls.Add(this.radioButtonLarge);
			this.groupBoxDotSize.Controls.Add(this.radioButtonSmall);
			this.groupBoxDotSize.FlatStyle = System.Windows.Forms.FlatStyle.System;
			resources.ApplyResources(this.groupBoxDotSize, "groupBoxDotSize");
			this.groupBoxDotSize.Name = "groupBoxDotSize";
			this.groupBoxDotSize.TabStop = false;
			// 
			// radioButtonLarge
			// 
			resources.ApplyResources(this.radioButtonLarge, "radioButtonLarge");
			this.radioButtonLarge.Name = "radioButtonLarge";
			this.radioButtonLarge.CheckedChanged += new System.EventHandler(this.radioButtonLarge_CheckedChanged);
			// 
			// radioButtonSmall
			// 
			resources.ApplyResources(this.radioButtonSmall, "radioButtonSmall");
			this.radioButtonSmall.Name = "radioButtonSmall";
			this.radioButtonSmall.CheckedChanged += new System.EventHandler(this.radioButtonSmall_CheckedChanged);
			// 
			// colorPanelDotColor
			// 
			this.colorPanelDotColor.Colors = ((System.Collections.ArrayList)(resources.GetObject("colorPanelDotColor.Colors")));
			this.colorPanelDotColor.DisplayCustomColors = true;
			resources.ApplyResources(this.colorPanelDotColor, "colorPanelDotColor");
			this.colorPanelDotColor.Name = "colorPanelDotColor";
			this.colorPanelDotColor.ReplaceSelectedColor = false;
			this.colorPanelDotColor.SelectedColor = System.Drawing.Color.Empty;
			this.colorPanelDotColor.SelectionChanged += new System.EventHandler(this.colorPanelDotColor_SelectionChanged);
			// 
			// ModifyDotDensityThemeControl
			// 
			this.Controls.Add(this.colorPanelDotColor);
			this.Controls.Add(this.groupBoxDotSize);
			this.Controls.Add(this.labelUnits);
			this.Controls.Add(this.numericTextBoxUnits);
			this.Controls.Add(this.labelDot);
			this.Name = "ModifyDotDensityThemeControl";
			resources.ApplyResources(this, "$this");
			this.Load += new System.EventHandler(this.ModifyDotDensityThemeControl_Load);
			this.groupBoxDotSize.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		/// <summary>
		/// Initial load
		/// </summary>
		private void ModifyDotDensityThemeControl_Load(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Handle change in size of DotSize parameter of the theme
		/// </summary>
		private void radioButtonSmall_CheckedChanged(object sender, System.EventArgs e)
		{
			if(!_bInitialized)
				return;
			// CheckedChanged fires on both buttons when the selection moves, so only the button
			// becoming checked writes the size, which is then set once.
			if(radioButtonSmall.Checked)
			{
				_themeDotDensity.DotSize = DotDensitySize.Small;
			}
		}
		/// <summary>
		/// Handle change in size of DotSize parameter of the theme
		/// </summary>
		private void radioButtonLarge_CheckedChanged(object sender, System.EventArgs e)
		{		
			if(!_bInitialized)
				return;
			if(radioButtonLarge.Checked)
			{
				_themeDotDensity.DotSize = DotDensitySize.Large;
			}
		}

		/// <summary>
		/// Handle change in Dot Color
		/// </summary>
		private void colorPanelDotColor_SelectionChanged(object sender, System.EventArgs e)
		{
			if(!_bInitialized)
				return;
			_themeDotDensity.DotColor = colorPanelDotColor.SelectedColor;


		}


		#region "Computed"

		/// <summary>
		/// Apply the custom control parameters to the argument theme
		/// </summary>
		/// <param name="theme">Theme that receives the edited parameters</param>
		internal void ApplyControls(DotDensityTheme theme)
		{	
			
			// The target takes the edited parameters from the theme held here.
			theme.Apply(_themeDotDensity);
		}

		#endregion

		#region "Calculations"

		/// <summary>
		/// Listen to change in units value per dot.
		/// Fire event to Dialog that is accessing this control
		/// </summary>

		private void numericTextBoxUnits_Validated(object sender, System.EventArgs e)
		{
			if(!_bInitialized)
				return;
			try
			{
				// Parsing happens only when the box reports valid input; Double.Parse uses the
				// current culture, matching the "R" formatting in Setup.
				if(numericTextBoxUnits.IsValid)
				{
					double unitsPerDot = Double.Parse(numericTextBoxUnits.Text);
					_themeDotDensity.ValuePerDot = unitsPerDot;
					// Use the delegate for updating the properties window.
					if(ValuePerDotChanged != null)
						ValuePerDotChanged(sender,e);

				}

			}
			catch(FormatException exc)
			{
				// A text that still fails to parse leaves ValuePerDot unchanged and raises no
				// event.
				exc.ToString();
			}
		}

		/// <summary>
		/// Control Error Routine
		/// </summary>

		private void HandleControlError(object sender, MapInfo.Windows.Controls.ControlErrorEventArgs e, string fieldName)
		{
			// Fills e.ErrorText with a localized message naming the field; error types not listed
			// here leave ErrorText as it was.
			switch(e.ErrorType)
			{
				case MapInfo.Windows.Controls.ControlErrorEventArgs.ControlErrorType.InvalidFormat:
					e.ErrorText = String.Format(_resources.GetString("Dialog.FieldInvalidNumericFormat"), fieldName );
					break;
				case MapInfo.Windows.Controls.ControlErrorEventArgs.ControlErrorType.NonNegative:
					e.ErrorText = String.Format(_resources.GetString("Dialog.FieldNonNegative"), fieldName);
					break;
				case MapInfo.Windows.Controls.ControlErrorEventArgs.ControlErrorType.OutOfRange:

					// The range bounds come from the sending box, so for any other sender
					// ErrorText is not set.
					if(sender is MapInfo.Windows.Controls.NumericTextBox)
					{
						MapInfo.Windows.Controls.NumericTextBox numericTextBox = (MapInfo.Windows.Controls.NumericTextBox)sender;
						e.ErrorText = String.Format(_resources.GetString("Dialog.FieldOutOfRange"), fieldName, numericTextBox.MinValue, numericTextBox.MaxValue);
					}
					break;
				case MapInfo.Windows.Controls.ControlErrorEventArgs.ControlErrorType.Required:
					e.ErrorText = String.Format(_resources.GetString("Dialog.FieldRequired"), fieldName);
					break;
				case MapInfo.Windows.Controls.ControlErrorEventArgs.ControlErrorType.NonZero:
					e.ErrorText = String.Format(_resources.GetString("Dialog.FieldZero"), fieldName);
					break;
			}
		}

		private void numericTextBoxUnits_ControlError(object sender, MapInfo.Windows.Controls.ControlErrorEventArgs e)
		{
		
				// Supplies the localized field name for the value-per-dot box.
				HandleControlError(sender, e, _resources.GetString("ModifyThemeDialog.DotDensity.ValuePerDotFieldName")
			);
		}
		#endregion
	}
}
