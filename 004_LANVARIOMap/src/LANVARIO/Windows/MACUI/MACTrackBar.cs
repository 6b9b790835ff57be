using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace LANVARIO.Windows.MACUI
{
    /// <summary>
    /// The time interval slider: a track line with one tick per position from Minimum to
    /// Maximum and a tracker the user drags from tick to tick. The ticks are labelled from the
    /// rows of TrackLineValue. With SingleYear each row is a month (column 1 holds its name) and
    /// positions 1 to Rows.Count show rows 0 to Rows.Count - 1; with MultiYear each row is a
    /// quarter (column 0 holds "Q1".."Q4", column 2 the year) and position n shows row n.
    /// </summary>
    public class MACTrackBar : Control
    {
        private int _value;
        private int _minimum;
        private int _maximum = 10;
        private int _slideYear;
        private SlidebarStyle _slidebarStyle = SlidebarStyle.SingleYear;
        private DataTable _trackLineValue;
        private Color _borderColor = Color.Transparent;
        private Color _tickColor = SystemColors.ControlText;
        private Color _trackLineColor = Color.Gainsboro;
        private Color _trackerColor = Color.Chartreuse;
        private int _tickHeight = 4;
        private int _trackLineHeight = 15;
        private int _indentHeight = 20;
        private Size _trackerSize = new Size(32, 32);
        private bool _dragging;

        /// <summary>
        /// Raised when the tracker moves to another position.
        /// </summary>
        public event ValueChangedHandler ValueChanged;

        public MACTrackBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.SupportsTransparentBackColor, true);
        }

        #region Properties

        [DefaultValue(0)]
        public int Value
        {
            get { return _value; }
            set
            {
                if (_value != value)
                {
                    _value = value;
                    Invalidate();
                    if (ValueChanged != null)
                    {
                        ValueChanged(this, value);
                    }
                }
            }
        }

        [DefaultValue(0)]
        public int Minimum
        {
            get { return _minimum; }
            set { _minimum = value; Invalidate(); }
        }

        [DefaultValue(10)]
        public int Maximum
        {
            get { return _maximum; }
            set { _maximum = value; Invalidate(); }
        }

        /// <summary>
        /// The year of the quarter under the tracker, shown above the bar in MultiYear style.
        /// </summary>
        [DefaultValue(0)]
        public int SlideYear
        {
            get { return _slideYear; }
            set { _slideYear = value; Invalidate(); }
        }

        public SlidebarStyle SlidebarStyle
        {
            get { return _slidebarStyle; }
            set { _slidebarStyle = value; Invalidate(); }
        }

        /// <summary>
        /// The rows that label the ticks. Callers fill the table in place, so every paint reads
        /// it again.
        /// </summary>
        [Browsable(false)]
        public DataTable TrackLineValue
        {
            get { return _trackLineValue; }
            set { _trackLineValue = value; Invalidate(); }
        }

        public Color BorderColor
        {
            get { return _borderColor; }
            set { _borderColor = value; Invalidate(); }
        }

        public Color TickColor
        {
            get { return _tickColor; }
            set { _tickColor = value; Invalidate(); }
        }

        public Color TrackLineColor
        {
            get { return _trackLineColor; }
            set { _trackLineColor = value; Invalidate(); }
        }

        public Color TrackerColor
        {
            get { return _trackerColor; }
            set { _trackerColor = value; Invalidate(); }
        }

        public int TickHeight
        {
            get { return _tickHeight; }
            set { _tickHeight = value; Invalidate(); }
        }

        public int TrackLineHeight
        {
            get { return _trackLineHeight; }
            set { _trackLineHeight = value; Invalidate(); }
        }

        /// <summary>
        /// The space kept free on the left and right ends and above the track line.
        /// </summary>
        public int IndentHeight
        {
            get { return _indentHeight; }
            set { _indentHeight = value; Invalidate(); }
        }

        public Size TrackerSize
        {
            get { return _trackerSize; }
            set { _trackerSize = value; Invalidate(); }
        }

        #endregion

        #region Layout

        private int TrackLeft
        {
            get { return _indentHeight + _trackerSize.Width / 2; }
        }

        private int TrackWidth
        {
            get { return Math.Max(1, Width - 2 * TrackLeft); }
        }

        private int TrackTop
        {
            get { return _indentHeight + _trackerSize.Height / 2 - _trackLineHeight / 2; }
        }

        private int PositionToX(int position)
        {
            int range = _maximum - _minimum;
            if (range <= 0)
            {
                return TrackLeft;
            }
            return TrackLeft + (int)Math.Round((double)(position - _minimum) * TrackWidth / range);
        }

        private int XToPosition(int x)
        {
            int range = _maximum - _minimum;
            if (range <= 0)
            {
                return _minimum;
            }
            int position = _minimum + (int)Math.Round((double)(x - TrackLeft) * range / TrackWidth);
            return Math.Max(_minimum, Math.Min(_maximum, position));
        }

        /// <summary>
        /// The label of a tick, or an empty string where no row belongs to the position (the
        /// padding positions of the SingleYear style).
        /// </summary>
        private string TickLabel(int position)
        {
            if (_trackLineValue == null)
            {
                return string.Empty;
            }
            int row = _slidebarStyle == SlidebarStyle.SingleYear ? position - 1 : position;
            if (row < 0 || row >= _trackLineValue.Rows.Count)
            {
                return string.Empty;
            }
            DataRow dataRow = _trackLineValue.Rows[row];
            if (_slidebarStyle == SlidebarStyle.SingleYear)
            {
                string month = Convert.ToString(dataRow[1]);
                return month.Length > 3 ? month.Substring(0, 3) : month;
            }
            return Convert.ToString(dataRow[0]) + " " + Convert.ToString(dataRow[2]);
        }

        #endregion

        #region Painting and mouse

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

            if (_borderColor != Color.Transparent)
            {
                using (Pen borderPen = new Pen(_borderColor))
                {
                    g.DrawRectangle(borderPen, 0, 0, Width - 1, Height - 1);
                }
            }

            Rectangle track = new Rectangle(TrackLeft, TrackTop, TrackWidth, _trackLineHeight);
            using (SolidBrush trackBrush = new SolidBrush(_trackLineColor))
            {
                g.FillRectangle(trackBrush, track);
            }

            if (_slidebarStyle == SlidebarStyle.MultiYear && _slideYear != 0)
            {
                TextRenderer.DrawText(g, _slideYear.ToString(), Font, new Rectangle(0, 0, Width, _indentHeight), ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }

            using (Pen tickPen = new Pen(_tickColor))
            {
                int tickTop = track.Bottom + 2;
                for (int position = _minimum; position <= _maximum; position++)
                {
                    int x = PositionToX(position);
                    g.DrawLine(tickPen, x, tickTop, x, tickTop + _tickHeight);
                    string label = TickLabel(position);
                    if (label.Length > 0)
                    {
                        Size size = TextRenderer.MeasureText(label, Font);
                        TextRenderer.DrawText(g, label, Font, new Point(x - size.Width / 2, tickTop + _tickHeight + 1), ForeColor);
                    }
                }
            }

            Rectangle tracker = TrackerBounds();
            using (SolidBrush trackerBrush = new SolidBrush(Enabled ? _trackerColor : SystemColors.ControlDark))
            {
                g.FillEllipse(trackerBrush, tracker);
            }
            using (Pen trackerPen = new Pen(_tickColor))
            {
                g.DrawEllipse(trackerPen, tracker);
            }
        }

        private Rectangle TrackerBounds()
        {
            int x = PositionToX(Math.Max(_minimum, Math.Min(_maximum, _value)));
            int centerY = TrackTop + _trackLineHeight / 2;
            return new Rectangle(x - _trackerSize.Width / 2, centerY - _trackerSize.Height / 2, _trackerSize.Width - 1, _trackerSize.Height - 1);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                _dragging = true;
                Value = XToPosition(e.X);
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (_dragging)
            {
                Value = XToPosition(e.X);
            }
            base.OnMouseMove(e);
        }

        /// <summary>
        /// The value is settled before MouseUp is raised, so a handler of MouseUp reads the
        /// position the tracker stopped at.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (_dragging)
            {
                _dragging = false;
                Value = XToPosition(e.X);
            }
            base.OnMouseUp(e);
        }

        #endregion
    }
}
