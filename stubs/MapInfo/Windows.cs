// Stand-in for the GIS engine that 004 is written against: its WinForms controls and dialogs
// (namespaces MapInfo.Windows, MapInfo.Windows.Controls, MapInfo.Windows.Dialogs). A plain stand-in
// that lets the project's code run, written from 004's calls alone. What it does: each control is a
// real WinForms control of the matching kind that keeps the styles, maps and values it is given;
// the map control makes its map in the session's map factory and keeps it the size of the control;
// a numeric text box checks its value on validation and raises ControlError; the theme legend and
// pie theme controls hold the named child controls that 004 looks up, filled from the frame or theme
// they are set up with; the style dialogs are empty forms with OK and Cancel that hand back the style
// they were given. What it doesn't do: nothing is drawn (no map, style sample or legend image), and
// no dialog offers a way to edit a style.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Mapping.Legends;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using MapInfo.Text;
using MapInfo.Tools;

namespace MapInfo.Windows
{
    // The engine's message texts that 004 asks for; any other name is handed back as it is.
    public class Resources
    {
        /// <summary>
        /// NumericTextBox runs its checks in a fixed order (blank, format, negative, zero, range)
        /// and reports only the first failure. It cancels validation only when a ControlError
        /// handler is attached; with none it just sets IsValid to false.
        /// ModifyThemeLegendControl.Setup clears its frame while it fills the children, so their
        /// change handlers do not write back. List index i stands for frame row Count - 1 - i, so
        /// with three rows the first list entry edits row 2. Each MapControl names its map from a
        /// static counter shared by all instances, giving Map1, Map2 and so on.
        /// </summary>
        static readonly Dictionary<string, string> texts = new Dictionary<string, string>
        {
            { "Dialog.FieldInvalidNumericFormat", "{0} must be a number." },
            { "Dialog.FieldNonNegative", "{0} must not be negative." },
            { "Dialog.FieldOutOfRange", "{0} must be between {1} and {2}." },
            { "Dialog.FieldRequired", "{0} is required." },
            { "Dialog.FieldZero", "{0} must not be zero." },
            { "ModifyThemeDialog.DotDensity.ValuePerDotFieldName", "Value per dot" },
        };

        Resources() { }
        public static Resources GetResources() { return new Resources(); }
        public string GetString(string name) { string text; return texts.TryGetValue(name, out text) ? text : name; }
    }
}

namespace MapInfo.Windows.Controls
{
    using Font = MapInfo.Styles.Font;

    public enum CheckMode { }

    public class Button : System.Windows.Forms.Button { }
    public class CheckBox : System.Windows.Forms.CheckBox { }
    public class ComboBox : System.Windows.Forms.ComboBox { }
    public class GroupBox : System.Windows.Forms.GroupBox { }
    public class Label : System.Windows.Forms.Label { }
    public class ListBox : System.Windows.Forms.ListBox { }
    public class RadioButton : System.Windows.Forms.RadioButton { }
    public class TabControl : System.Windows.Forms.TabControl { }
    public class TextBox : System.Windows.Forms.TextBox { }
    public class ColorListBox : ListBox { public System.Drawing.Color SelectedColor { get; set; } }

    public class NumericComboBox : ComboBox { public double MaximumValue { get; set; } }

    public class ControlErrorEventArgs : EventArgs
    {
        public enum ControlErrorType { InvalidFormat, NonNegative, NonZero, OutOfRange, Required }
        internal ControlErrorEventArgs(ControlErrorType errorType) { ErrorType = errorType; }
        public ControlErrorType ErrorType { get; private set; }
        public string ErrorText { get; set; }
    }

    public delegate void ControlErrorEventHandler(object sender, ControlErrorEventArgs e);

    // Checks its text when it is validated; an error is raised through ControlError, with its
    // text shown in a message box when a handler gives one.
    public class NumericTextBox : TextBox
    {
        public bool AllowBlank { get; set; }
        public bool AllowNegative { get; set; }
        public bool AllowZero { get; set; }
        public bool UseMinMaxRange { get; set; }
        public int MinValue { get; set; }
        public int MaxValue { get; set; }
        public string ErrorMsg { get; set; }
        public bool IsValid { get; set; }
        public event ControlErrorEventHandler ControlError;

        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);
            double value;
            ControlErrorEventArgs.ControlErrorType? error = null;
            if (Text.Trim().Length == 0) { if (!AllowBlank) error = ControlErrorEventArgs.ControlErrorType.Required; }
            else if (!double.TryParse(Text, out value)) error = ControlErrorEventArgs.ControlErrorType.InvalidFormat;
            else if (value < 0 && !AllowNegative) error = ControlErrorEventArgs.ControlErrorType.NonNegative;
            else if (value == 0 && !AllowZero) error = ControlErrorEventArgs.ControlErrorType.NonZero;
            else if (UseMinMaxRange && (value < MinValue || value > MaxValue)) error = ControlErrorEventArgs.ControlErrorType.OutOfRange;
            IsValid = error == null;
            if (error == null || ControlError == null) return;
            ControlErrorEventArgs args = new ControlErrorEventArgs(error.Value) { ErrorText = ErrorMsg };
            ControlError(this, args);
            if (!string.IsNullOrEmpty(args.ErrorText)) MessageBox.Show(args.ErrorText);
            e.Cancel = true;
        }
    }

    public class CustomBitmapButton : Button
    {
        public enum Types { Normal, Button, ButtonMouseOver }
        public Types ButtonType { get; set; }
        public bool FlatMode { get; set; }
        public bool PaintFocusRectangle { get; set; }
        public bool Toggled { get; set; }
    }

    public class StyleSampleBitmapButton : CustomBitmapButton, ISupportInitialize
    {
        public AreaStyle AreaStyle { get; set; }
        public BaseLineStyle LineStyle { get; set; }
        public BasePointStyle SymbolStyle { get; set; }
        public TextStyle TextStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class StyleSample : Control
    {
        internal Style Sample;
        internal string SampleText;
        public bool IgnoreLostFocusEvent { get; set; }
        public void ApplyAreaStyle(AreaStyle style) { Sample = style; }
        public void ApplyLineStyle(BaseLineStyle style) { Sample = style; }
        public void ApplySymbol(BasePointStyle style) { Sample = style; }
        public void ApplySymbol(TextStyle style, string text, int size, Alignment alignment, Spacing spacing) { Sample = style; SampleText = text; }
    }

    public class ColorPanel : UserControl
    {
        Color selectedColor;
        public ArrayList Colors { get; set; }
        public bool DisplayCustomColors { get; set; }
        public bool ReplaceSelectedColor { get; set; }
        public event EventHandler SelectionChanged;

        public Color SelectedColor
        {
            get { return selectedColor; }
            set { selectedColor = value; if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty); }
        }
    }

    public class LineStyleControl : UserControl
    {
        BaseLineStyle lineStyle;
        public event EventHandler LineStyleChanged;

        public BaseLineStyle LineStyle
        {
            get { return lineStyle; }
            set { lineStyle = value; if (LineStyleChanged != null) LineStyleChanged(this, EventArgs.Empty); }
        }
    }

    public class SymbolStyleControl : UserControl
    {
        public bool FontNameControlEnabled { get; set; }
        public BasePointStyle SymbolStyle { get; set; }
    }

    public class VisibleRangeControl : UserControl
    {
        public DistanceUnit DistanceUnit { get; set; }
        public VisibleRange VisibleRange { get; set; }
        public bool VisibleRangeEnabled { get; set; }
    }

    public class LabelSourceControlBase : UserControl
    {
        internal LabelSource LabelSource;
        public Map Map { get; set; }
        public void Setup(LabelSource labelSource) { LabelSource = labelSource; }
    }

    public class LabelSourceAutolabelControl : LabelSourceControlBase { public bool ShowHelpText { get; set; } }
    public class LabelSourcePositionControl : LabelSourceControlBase { }
    public class LabelSourceRulesControl : LabelSourceControlBase { }
    public class LabelSourceStyleControl : LabelSourceControlBase { }
    public class LabelSourceVisibilityControl : LabelSourceControlBase { }

    public class LegendControl : UserControl
    {
        public Legend Legend { get; set; }
        public Map Map { get; set; }
    }

    public class ScaleBarAdornmentControl : UserControl
    {
        public ScaleBarAdornmentControl(ScaleBarAdornment adornment, Map map) { Location = adornment.Location; Size = adornment.Size; }
    }

    public class MapControl : UserControl, IViewer
    {
        static int count;

        public MapControl()
        {
            Map = Session.Current.MapFactory.CreateEmptyMap("Map" + ++count, "Map" + count, ClientSize);
            Tools = new MapTools();
        }

        public Map Map { get; private set; }
        public MapTools Tools { get; private set; }
        public IViewer Viewer { get { return this; } }

        public void AddAdornment(IAdornment adornment, Control control)
        {
            Map.Adornments.Add(adornment);
            Controls.Add(control);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (Map != null) Map.Size = ClientSize;
        }
    }

    static class Child
    {
        internal static T Add<T>(Control parent, string name, int top) where T : Control, new()
        {
            T control = new T { Name = name, Top = top, Left = 8, Width = 200 };
            parent.Controls.Add(control);
            return control;
        }
    }

    // Title, subtitle, ordering and count edits go to the frame; the label box edits the text of the
    // row selected in the list, which shows the rows last to first.
    public class ModifyThemeLegendControl : UserControl
    {
        readonly TextBox textBoxTitle, textBoxSubtitle, textBoxSelectedLabel;
        readonly CheckBox checkBoxShowCount;
        readonly RadioButton radioButtonAscending;
        readonly ListBox listBoxLabels;
        readonly StyleSampleBitmapButton styleSampleBitmapButtonTitleFont, styleSampleBitmapButtonSubtitleFont, styleSampleBitmapButtonLabelFont, styleSampleBitmapButtonBorder;
        ThemeLegendFrame frame;

        public ModifyThemeLegendControl()
        {
            int top = 0;
            textBoxTitle = Child.Add<TextBox>(this, "textBoxTitle", top += 4);
            textBoxSubtitle = Child.Add<TextBox>(this, "textBoxSubtitle", top += 26);
            styleSampleBitmapButtonTitleFont = Child.Add<StyleSampleBitmapButton>(this, "styleSampleBitmapButtonTitleFont", top += 26);
            styleSampleBitmapButtonSubtitleFont = Child.Add<StyleSampleBitmapButton>(this, "styleSampleBitmapButtonSubtitleFont", top += 26);
            styleSampleBitmapButtonLabelFont = Child.Add<StyleSampleBitmapButton>(this, "styleSampleBitmapButtonLabelFont", top += 26);
            styleSampleBitmapButtonBorder = Child.Add<StyleSampleBitmapButton>(this, "styleSampleBitmapButtonBorder", top += 26);
            Child.Add<CheckBox>(this, "checkBoxShowBorder", top += 26);
            Child.Add<CheckBox>(this, "checkBoxShowLabel", top += 26);
            checkBoxShowCount = Child.Add<CheckBox>(this, "checkBoxShowCount", top += 26);
            radioButtonAscending = Child.Add<RadioButton>(this, "radioButtonAscending", top += 26);
            Child.Add<RadioButton>(this, "radioButtonDescending", top += 26);
            listBoxLabels = Child.Add<ListBox>(this, "listBoxLabels", top += 26);
            textBoxSelectedLabel = Child.Add<TextBox>(this, "textBoxSelectedLabel", top += listBoxLabels.Height + 4);
            Child.Add<Button>(this, "buttonDefaults", top += 26);

            textBoxTitle.TextChanged += (s, e) => { if (frame != null) frame.Title = textBoxTitle.Text; };
            textBoxSubtitle.TextChanged += (s, e) => { if (frame != null) frame.SubTitle = textBoxSubtitle.Text; };
            checkBoxShowCount.CheckedChanged += (s, e) => { if (frame != null) frame.ShowCount = checkBoxShowCount.Checked; };
            radioButtonAscending.CheckedChanged += (s, e) => { if (frame != null) frame.Ascending = radioButtonAscending.Checked; };
            listBoxLabels.SelectedIndexChanged += (s, e) => { if (listBoxLabels.SelectedItem != null) textBoxSelectedLabel.Text = listBoxLabels.SelectedItem.ToString(); };
            textBoxSelectedLabel.TextChanged += (s, e) =>
            {
                int i = listBoxLabels.SelectedIndex;
                if (frame == null || i < 0 || i >= frame.Rows.Count || (string)listBoxLabels.Items[i] == textBoxSelectedLabel.Text) return;
                frame.Rows[frame.Rows.Count - 1 - i].Text = textBoxSelectedLabel.Text;
                listBoxLabels.Items[i] = textBoxSelectedLabel.Text;
            };
        }

        public void Setup(ThemeLegendFrame frame)
        {
            this.frame = null;
            textBoxTitle.Text = frame.Title;
            textBoxSubtitle.Text = frame.SubTitle;
            checkBoxShowCount.Checked = frame.ShowCount;
            radioButtonAscending.Checked = frame.Ascending;
            styleSampleBitmapButtonTitleFont.TextStyle = new TextStyle(frame.TitleStyle);
            styleSampleBitmapButtonSubtitleFont.TextStyle = new TextStyle(frame.SubTitleStyle);
            styleSampleBitmapButtonLabelFont.TextStyle = new TextStyle(frame.RowTextStyle);
            styleSampleBitmapButtonBorder.LineStyle = frame.BorderLineStyle;
            listBoxLabels.Items.Clear();
            for (int i = frame.Rows.Count - 1; i >= 0; i--) listBoxLabels.Items.Add(frame.Rows[i].Text ?? "");
            this.frame = frame;
        }
    }

    public class ModifyPieThemeControl : UserControl
    {
        readonly CheckBox checkBoxGraduated, checkBoxHalfPies;
        readonly NumericTextBox numericTextBoxDiameter, numericTextBoxStartAngle;

        public ModifyPieThemeControl()
        {
            checkBoxGraduated = Child.Add<CheckBox>(this, "checkBoxGraduated", 4);
            checkBoxHalfPies = Child.Add<CheckBox>(this, "checkBoxHalfPies", 30);
            numericTextBoxDiameter = Child.Add<NumericTextBox>(this, "numericTextBoxDiameter", 56);
            numericTextBoxStartAngle = Child.Add<NumericTextBox>(this, "numericTextBoxStartAngle", 82);
        }

        public void Setup(PieTheme theme)
        {
            checkBoxGraduated.Checked = theme.Graduated;
            checkBoxHalfPies.Checked = theme.Half;
            numericTextBoxDiameter.Text = theme.Size.Width.ToString();
            numericTextBoxStartAngle.Text = theme.StartAngle.ToString();
        }
    }
}

namespace MapInfo.Windows.Dialogs
{
    // A style dialog hands back the style it was given (or a default one); OK and Cancel close it.
    public class StyleDialog : Form
    {
        internal StyleDialog()
        {
            System.Windows.Forms.Button ok = new System.Windows.Forms.Button { Name = "buttonAccept", Text = "OK", DialogResult = DialogResult.OK, Top = 8, Left = 8 };
            System.Windows.Forms.Button cancel = new System.Windows.Forms.Button { Name = "buttonCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Top = 8, Left = 96 };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }

    public class AreaStyleDlg : StyleDialog { public AreaStyle AreaStyle { get; set; } = new AreaStyle(); }
    public class LineStyleDlg : StyleDialog { public BaseLineStyle LineStyle { get; set; } = new SimpleLineStyle(); }
    public class SymbolStyleDlg : StyleDialog { public BasePointStyle SymbolStyle { get; set; } = new SimpleVectorPointStyle(); }
    public class TextStyleDlg : StyleDialog { public MapInfo.Styles.Font FontStyle { get; set; } = new MapInfo.Styles.Font(); }
}
