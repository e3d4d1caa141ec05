/*
 * A base control that draws its own border and hosts a horizontal and a vertical scroll bar as
 * child controls over a virtual document of size ScrollSize. The scroll position is stored as
 * negated bar values. UpdateScrollbars picks which bars are visible, lays them out inside the
 * border, sets their ranges and repaints; changes to the border, the ScrollBars setting, the
 * document size and the control size all run it. Bar value changes reach OnScroll only while
 * _fireOnScroll is set. ClientRectangle is hidden by a version that excludes the border and
 * visible bars, and OnPaint leaves the clip set to that area.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using C1.Util;
using C1.Util.Localization;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    /// <summary>
    /// Base class for scrollable controls.
    /// </summary>
    public abstract class ScrollableControl : System.Windows.Forms.Control
    {
        #region Fields

        // data members
        protected Size _scrollSize;                 // document size
        /// <summary>
        /// _borderWidth is 0 when BorderStyle is None and 1 otherwise, and it is taken off every
        /// edge in layout and in ClientRectangle.
        /// </summary>
        protected BorderStyleEnum _borderStyle;     // border style
        protected int _borderWidth;                 // border width  
        protected ScrollBars _scrollBars;           // which scrollbars are visible
        protected HScrollBar _hScrollBar;           // control's horizontal scroll bar
        protected VScrollBar _vScrollBar;           // control's vertical scroll bar
        protected Cursor _userCursor;               // preferred user cursor
        /// <summary>
        /// UpdateScrollbars sets these flags, and ClientRectangle and OnPaint read them, so they
        /// must be current before either one runs.
        /// </summary>
        protected bool _sbHorz, _sbVert;            // displaying horizontal/vertical scroll bots
        protected bool _track;                      // scroll as the user drags the scrollbar thumb
        /// <summary>
        /// While this flag is true, ValueChanged on either bar calls OnScroll.
        /// </summary>
        protected bool _fireOnScroll;               // fire OnScroll

        // work fields
        int _tickLast = -1;             // last mouse time-stamp calculated in OnMouseDown

        #endregion

        #region ctor
        /// <summary>
        /// The bars must exist before the property setters run, because the ScrollBars setter reads
        /// ScrollPosition, and ScrollPosition reads the bars' values. A SmallChange of 10 moves ten
        /// document units per arrow click.
        /// </summary>
        public ScrollableControl()
        {
            // instantiate/initialize scroll bars
            _vScrollBar = new VScrollBar();
            _vScrollBar.SmallChange = 10;
            _vScrollBar.ValueChanged += new EventHandler(_vScrollBar_ValueChanged);
            _hScrollBar = new HScrollBar();
            _hScrollBar.SmallChange = 10;
            _hScrollBar.ValueChanged += new EventHandler(_hScrollBar_ValueChanged);
            Controls.Add(_vScrollBar);
            Controls.Add(_hScrollBar);

            // set defaults
            _userCursor = Cursors.Default;
            _borderStyle = BorderStyleEnum.Fixed3D;
            _borderWidth = 1;
            ScrollBars = ScrollBars.Both;
            ScrollSize = new Size(0, 0);
            ScrollTrack = true;
            UpdateScrollbars();
        }
        #endregion

        #region Properties
        [C1Description("ScrollBars", "Gets or sets which scroll bars should appear on the control.")]
        [DefaultValue(ScrollBars.Both), Browsable(true), C1Category("Layout")]
        public ScrollBars ScrollBars
        {
            get { return _scrollBars; }
            // Turning a bar off also moves that axis back to zero, since the user could no longer
            // scroll it; the ScrollPosition setter then clamps the result.
            set
            {
                if (_scrollBars == value) return;
                _scrollBars = value;
                Point pt = ScrollPosition;
                switch (_scrollBars)
                {
                    case ScrollBars.Vertical: pt.X = 0; break;
                    case ScrollBars.Horizontal: pt.Y = 0; break;
                    case ScrollBars.None: pt.X = 0; pt.Y = 0; break;
                }
                ScrollPosition = pt;
                UpdateScrollbars();
            }
        }

        // document size
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        internal Size ScrollSize
        {
            get { return _scrollSize; }
            set
            {
                _scrollSize = value;
                UpdateScrollbars();
            }
        }
        [C1Description("ScrollPosition", "Gets or sets the current scroll position.")]
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Point ScrollPosition
        {
            // A horizontal bar value of 120 means the document is shifted left, so X is -120.
            get
            {
                Debug.Assert((-_hScrollBar.Value >= 0) || _hScrollBar.Maximum == 0);
                return new Point(-_hScrollBar.Value, -_vScrollBar.Value);
            }
            // Negates the point back into bar values and clamps each one. With a 200-pixel view, a
            // 500-pixel document and X = -400, the value 400 is cut to 500 - 200 = 300, so X ends
            // up as -300. Nothing happens if both values already match.
            set
            {
                Point pt = value;
                Rectangle rc = ClientRectangle;
                int x = CheckScrollBarValue(-pt.X, _hScrollBar, rc.Width, _scrollSize.Width);
                int y = CheckScrollBarValue(-pt.Y, _vScrollBar, rc.Height, _scrollSize.Height);
                if (_hScrollBar.Value == x && _vScrollBar.Value == y) return;
                bool onScroll = _fireOnScroll;
                // While the values are assigned, OnScroll fires for each bar that actually moves;
                // the earlier flag value is restored afterwards.
                _fireOnScroll = true;
                if (_hScrollBar.Value != x) _hScrollBar.Value = x;
                if (_vScrollBar.Value != y) _vScrollBar.Value = y;
                _fireOnScroll = onScroll;
                UpdateScrollbars();
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        internal HScrollBar ScrollBarHorz
        {
            get
            {
                return _hScrollBar;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        internal VScrollBar ScrollBarVert
        {
            get
            {
                return _vScrollBar;
            }
        }

        [C1Description("ScrollTrack", "Gets or sets whether the control should scroll as the user drags the scrollbar thumb.")]
        [Browsable(true), DefaultValue(true), Category("Behavior")]
        public bool ScrollTrack
        {
            get { return _track; }
            set { _track = value; }
        }
        [DefaultValue(BorderStyleEnum.Fixed3D), Browsable(true), Category("Appearance")]
        [C1Description("BorderStyle", "Gets or sets the type of border around the control.")]
        public BorderStyleEnum BorderStyle
        {
            get { return _borderStyle; }
            set
            {
                if (_borderStyle == value) return;
                _borderStyle = value;
                _borderWidth = (value == BorderStyleEnum.None) ? 0 : 1;
                UpdateScrollbars();
            }
        }
        #endregion

        #region Scrolling
        // update positions, size, visibility and max/min/real of scrollbars
        protected virtual void UpdateScrollbars()
        {
            // get client area
            Rectangle rcE = base.ClientRectangle;

            // client area without both scrollbars and the border
            Rectangle rcS = rcE;
            // rcE is the full control area with the border included, and rcS is what remains after
            // both bars and the border are removed.
            rcS.Width -= _vScrollBar.Width + _borderWidth * 2;
            rcS.Height -= _hScrollBar.Height + _borderWidth * 2;

            // figure out scrollbars
            _sbHorz = _sbVert = false;
            // A bar is needed when the document is larger than the full area. A bar that appears
            // can then force the other one by shrinking the space across it. Example: a 200x200
            // control with a 190x250 document and 17-pixel bars gets a vertical bar (250 > 200),
            // which leaves 181 pixels of width, so a horizontal bar follows (190 > 181).
            if (_scrollSize.Height > rcE.Height)
                _sbVert = true;
            if (_scrollSize.Width > rcE.Width)
                _sbHorz = true;
            if (!_sbHorz && _sbVert)
            {
                if (_scrollSize.Width > rcS.Width)
                    _sbHorz = true;
            }
            if (_sbHorz && !_sbVert)
            {
                if (_scrollSize.Height > rcS.Height)
                    _sbVert = true;
            }
            // The ScrollBars setting can only remove bars; it never shows a bar the document
            // doesn't need.
            switch (_scrollBars)
            {
                case ScrollBars.None:
                    _sbVert = _sbHorz = false;
                    break;
                case ScrollBars.Vertical:
                    _sbHorz = false;
                    break;
                case ScrollBars.Horizontal:
                    _sbVert = false;
                    break;
            }

            // show scrollbars
            _hScrollBar.Visible = _sbHorz;
            _vScrollBar.Visible = _sbVert;

            // position scrollbars
            _vScrollBar.Top = rcE.Top + _borderWidth;
            _vScrollBar.Left = rcE.Right - _vScrollBar.Width - _borderWidth;
            // When both bars show, each one is shortened so the bottom-right square stays free;
            // OnPaint fills that square.
            _vScrollBar.Height = (_sbHorz) ? rcS.Height : rcE.Height - _borderWidth * 2;
            _hScrollBar.Left = rcE.Left + _borderWidth;
            _hScrollBar.Top = rcE.Bottom - _hScrollBar.Height - _borderWidth;
            _hScrollBar.Width = (_sbVert) ? rcS.Width : rcE.Width - _borderWidth * 2;

            // update scrollbar values
            rcE = ClientRectangle;
            // The overridden ClientRectangle reads the visibility flags set above, so this step
            // must come after them.
            UpdateScrollbar(_hScrollBar, rcE.Width, _scrollSize.Width);
            UpdateScrollbar(_vScrollBar, rcE.Height, _scrollSize.Height);

            // done
            _fireOnScroll = true;
            Invalidate();
        }
        /// <summary>
        /// Clamps a requested value to the range from Minimum to szdoc - szview. A negative view,
        /// or a view larger than the document, always gives 0.
        /// </summary>
        int CheckScrollBarValue(int val, ScrollBar sb, int szview, int szdoc)
        {
            // if the entire document fits into the view, position is always at top/left
            if (szview < 0 || szview > szdoc) return 0;

            // fix out-of-bound requests
            if (val > sb.Maximum)
                val = sb.Maximum;
            if (val > szdoc - szview)
                val = szdoc - szview;
            if (val < sb.Minimum)
                val = sb.Minimum;

            // done
            return val;
        }
        /// <summary>
        /// Setting Maximum to szdoc - 1 and LargeChange to szview makes the highest value a user
        /// can reach equal szdoc - szview, the same limit CheckScrollBarValue uses. For a 500-unit
        /// document and a 200-unit view, that is Maximum 499 with a top value of 300. A negative
        /// view leaves the bar untouched.
        /// </summary>
        void UpdateScrollbar(ScrollBar sb, int szview, int szdoc)
        {
            // do nothing if view is invalid
            if (szview < 0) return;

            // reset scrollbar if its functionality is not needed
            if (szview >= szdoc)
            {
                // the entire document fits...
                sb.Maximum = sb.Minimum = sb.Value = 0;
            }
            else
            {
                // calculate real limit
                sb.Maximum = szdoc - 1;

                // set scroll minimum
                sb.Minimum = 0;

                // set number of pages to scroll
                sb.LargeChange = szview;

                // take care of resizes that make ScrollPosition invalid
                int tmp = szdoc - szview;
                // When a resize enlarges the view, the old value can exceed the new limit; it is
                // pulled back so the last page still fills the view.
                if (tmp > 0 && sb.Value > tmp)
                {
                    sb.Value = tmp;
                }
                if (sb.Value < 0) sb.Value = 0;
            }
        }
        #endregion

        #region Scrolling events

        // horizontal scrollbar value has changed
        void _hScrollBar_ValueChanged(object sender, EventArgs e)
        {
            if (_fireOnScroll)
                OnScroll(ScrollBars.Horizontal);
        }

        // vertical scrollbar value has changed
        void _vScrollBar_ValueChanged(object sender, EventArgs e)
        {
            if (_fireOnScroll)
                OnScroll(ScrollBars.Vertical);
        }

        // notifications
        protected virtual void OnScroll(ScrollBars sb)
        {
            // The default reaction to a scroll is a repaint.
            Invalidate();
        }
        protected virtual void OnScrollTip(int newValue)
        {
        }
        #endregion

        #region Overrides
        protected override void OnMouseMove(MouseEventArgs e)
        {
            // okay, this is improbable, but sometimes it happens: it looks like when the user enters the
            // control from the outside, we send a move event rather than an enter event...
            if (e.Button == System.Windows.Forms.MouseButtons.None)
            {
                Point pt = new Point(e.X, e.Y);
                // This uses the overridden ClientRectangle, so buttonless moves over the border
                // strip are dropped as well.
                if (!ClientRectangle.Contains(pt.X, pt.Y))
                    return;
            }
            // base class
            base.OnMouseMove(e);
        }
        /// <summary>
        /// Derived controls that call this first get the clip set to the client area, so their
        /// drawing cannot cover the border or the corner square.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            // get paint area
            Graphics g = e.Graphics;

            // paint border border (we manage the border painting because
            // we draw with different colors on different platforms).
            if (_borderStyle != BorderStyleEnum.None)
            {
                // DrawRectangle covers width + 1 pixels, so Width - 1 and Height - 1 keep the
                // frame inside the control.
                Rectangle rcE = new Rectangle(0, 0, Width - 1, Height - 1);
                g.DrawRectangle(SystemPens.WindowFrame, rcE);
            }

            // paint empty sizegrip rectangle
            if (_sbHorz && _sbVert)
            {
                Rectangle rc = new Rectangle(_hScrollBar.Right, _vScrollBar.Bottom, _vScrollBar.Width, _hScrollBar.Height);
                g.FillRectangle(SystemBrushes.Control, rc);
            }

            // limit painting to our rectangle
            SetClip(g, ClientRectangle);
        }
        protected override void OnResize(EventArgs e)
        {
            // Layout is redone before the base raises Resize, so handlers see the updated bars and
            // client area.
            UpdateScrollbars();
            base.OnResize(e);
        }
        /// <summary>
        /// For a 200x150 control with a border and both 17-pixel bars, this returns 181x131 at (1,
        /// 1). Code that reaches the control through a Control reference gets the base value
        /// instead.
        /// </summary>
        new public Rectangle ClientRectangle
        {
            get
            {
                Rectangle rcClient = base.ClientRectangle;
                rcClient.Inflate(-_borderWidth, -_borderWidth);
                if (_sbHorz)
                    rcClient.Height -= _hScrollBar.Height;
                if (_sbVert)
                    rcClient.Width -= _vScrollBar.Width;

                return rcClient;
            }
        }
        /// <summary>
        /// Removes rc from the current clip when that clip is a finite, non-empty region; an empty
        /// clip is left unchanged.
        /// </summary>
        protected void ExcludeClip(Graphics g, Rectangle rc)
        {
            Region rgn = g.Clip;
            if (rgn.IsEmpty(g)) return;
            if (rgn.IsInfinite(g))
            {
                g.Clip = new Region(rc);
                return;
            }
            rgn.Exclude(new Region(rc));
            g.Clip = rgn;
        }
        protected void SetClip(Graphics g, Rectangle rc)
        {
            g.Clip = new Region(rc);
        }
        #endregion

        #region Mouse
        // Test for double-click instead of intercepting single clicks to increase
        // performance on control-heavy apps
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            int tcTick = System.Environment.TickCount;
            // Only a positive stored tick counts as an earlier press, so -1 means there is none.
            if (_tickLast > 0)
            {
                int delta = tcTick - _tickLast;
                // The time window comes from C1.Util.SystemInformation.DoubleClickTime, and a
                // second press inside it closes the pair.
                if (delta < C1.Util.SystemInformation.DoubleClickTime)
                {
                    _tickLast = -1; // !! must do this or consequetive first/second taps are seen as double clicks
                    return;
                }
            }
            _tickLast = tcTick;
        }
        #endregion
    }
}
