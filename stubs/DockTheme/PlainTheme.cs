// Stand-in for a DockPanelSuite theme package (the ThemeVS20xx packages are not served): the plainest theme that
// lets the dock panel show its documents with tabs, tool windows with captions, splitters and the drag indicators.
// Drawn with system colours only. Auto-hidden windows get no tab strip.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace DockTheme
{
    public class PlainTheme : ThemeBase
    {
        public PlainTheme()
        {
            Skin = new DockPanelSkin();
            ColorPalette = new DockPanelColorPalette(new Palette());
            Extender.DockPaneStripFactory = new Factory();
            Extender.DockPaneCaptionFactory = new Factory();
            Extender.AutoHideStripFactory = new Factory();
            Extender.AutoHideWindowFactory = new Factory();
            Extender.DockWindowFactory = new Factory();
            Extender.WindowSplitterControlFactory = new Factory();
            Extender.DockPaneSplitterControlFactory = new Factory();
            Extender.DockIndicatorFactory = new Factory();
            Extender.DockOutlineFactory = new Factory();
            Extender.PaneIndicatorFactory = new Factory();
            Extender.PanelIndicatorFactory = new Factory();
        }

        private class Palette : IPaletteFactory
        {
            /// <summary>
            /// Leaves every palette colour at its default, whereas the library's own theme packages
            /// fill the palette here; the drawing code in this theme reads system colours instead.
            /// </summary>
            public void Initialize(DockPanelColorPalette palette) { }
        }

        private class Factory : DockPanelExtender.IDockPaneStripFactory, DockPanelExtender.IDockPaneCaptionFactory,
            DockPanelExtender.IAutoHideStripFactory, DockPanelExtender.IAutoHideWindowFactory, DockPanelExtender.IDockWindowFactory,
            DockPanelExtender.IWindowSplitterControlFactory, DockPanelExtender.IDockPaneSplitterControlFactory,
            DockPanelExtender.IDockIndicatorFactory, DockPanelExtender.IDockOutlineFactory,
            DockPanelExtender.IPaneIndicatorFactory, DockPanelExtender.IPanelIndicatorFactory
        {
            public DockPaneStripBase CreateDockPaneStrip(DockPane pane) { return new Strip(pane); }
            public DockPaneCaptionBase CreateDockPaneCaption(DockPane pane) { return new Caption(pane); }
            public AutoHideStripBase CreateAutoHideStrip(DockPanel panel) { return new AutoHideStrip(panel); }
            public DockPanel.AutoHideWindowControl CreateAutoHideWindow(DockPanel panel) { return new AutoHideWindow(panel); }
            public DockWindow CreateDockWindow(DockPanel dockPanel, DockState dockState) { return new Window(dockPanel, dockState); }
            public SplitterBase CreateSplitterControl(ISplitterHost host) { return new Splitter(); }
            public DockPane.SplitterControlBase CreateSplitterControl(DockPane pane) { return new PaneSplitter(pane); }
            public DockPanel.DockDragHandler.DockIndicator CreateDockIndicator(DockPanel.DockDragHandler handler) { return new DockPanel.DockDragHandler.DockIndicator(handler); }
            public DockOutlineBase CreateDockOutline() { return new Outline(); }
            public DockPanel.IPaneIndicator CreatePaneIndicator(ThemeBase theme) { return new PaneIndicator(); }
            public DockPanel.IPanelIndicator CreatePanelIndicator(DockStyle style, ThemeBase theme) { return new PanelIndicator(style); }
        }

        /// <summary>Tabs in a row: on top for documents, at the bottom for tool windows when there are several.</summary>
        private class Strip : DockPaneStripBase
        {
            public Strip(DockPane pane) : base(pane)
            {
                SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
                Font = SystemFonts.MenuFont;
                _boldFont = new Font(Font, FontStyle.Bold);
            }

            private readonly Font _boldFont;

            private bool IsDocument { get { return Appearance == DockPane.AppearanceStyle.Document; } }

            protected override int MeasureHeight()
            {
                if (!IsDocument && Tabs.Count <= 1) return 0;
                return Font.Height + 8;
            }

            /// <summary>
            /// Empty, so a tab that does not fit is never scrolled into view and tabs past the
            /// right edge are simply clipped, whereas the library's themes keep the active tab
            /// visible.
            /// </summary>
            protected override void EnsureTabVisible(IDockContent content) { }

            protected override int HitTest(Point point)
            {
                for (int i = 0; i < Tabs.Count; i++)
                    if (GetTabBounds(Tabs[i]).Contains(point)) return i;
                return -1;
            }

            protected override Rectangle GetTabBounds(Tab tab)
            {
                int x = 2;
                for (int i = 0; i < Tabs.Count; i++)
                {
                    int w = TabWidth(Tabs[i]);
                    if (Tabs[i] == tab) return new Rectangle(x, IsDocument ? 2 : 0, w, Height - 2);
                    x += w + 1;
                }
                return Rectangle.Empty;
            }

            public override GraphicsPath GetOutline(int index)
            {
                GraphicsPath path = new GraphicsPath();
                Rectangle rect = index >= 0 && index < Tabs.Count ? GetTabBounds(Tabs[index]) : ClientRectangle;
                path.AddRectangle(RectangleToScreen(rect));
                path.AddRectangle(DockPane.RectangleToScreen(DockPane.ClientRectangle));
                return path;
            }

            private bool ShowIcon { get { return IsDocument && DockPane.DockPanel.ShowDocumentIcon; } }

            private int TabWidth(Tab tab)
            {
                return TextRenderer.MeasureText(tab.Content.DockHandler.TabText ?? "", _boldFont).Width + 12 + (ShowIcon ? 18 : 0);
            }

            protected override void OnRefreshChanges() { Invalidate(); }

            /// <summary>
            /// Draws no close button on any tab, unlike the library's themes, which draw one on
            /// document tabs; closing must come from elsewhere in the application.
            /// </summary>
            protected override void OnPaint(PaintEventArgs e)
            {
                e.Graphics.Clear(SystemColors.Control);
                foreach (Tab tab in Tabs)
                {
                    Rectangle rect = GetTabBounds(tab);
                    bool active = DockPane.ActiveContent == tab.Content;
                    e.Graphics.FillRectangle(active ? SystemBrushes.Window : SystemBrushes.ControlLight, rect);
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
                    int x = rect.X + 6;
                    Icon icon = tab.Content.DockHandler.Icon;
                    if (ShowIcon && icon != null)
                    {
                        e.Graphics.DrawIcon(icon, new Rectangle(x, rect.Y + (rect.Height - 16) / 2, 16, 16));
                        x += 18;
                    }
                    TextRenderer.DrawText(e.Graphics, tab.Content.DockHandler.TabText, active ? _boldFont : Font,
                        new Rectangle(x, rect.Y, rect.Right - x, rect.Height), SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
                }
            }
        }

        /// <summary>The title bar of a tool window pane.</summary>
        private class Caption : DockPaneCaptionBase
        {
            public Caption(DockPane pane) : base(pane)
            {
                SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
                Font = SystemFonts.MenuFont;
            }

            protected override int MeasureHeight() { return Font.Height + 6; }

            protected override void OnRefreshChanges() { Invalidate(); }

            /// <summary>
            /// Paints only the caption text, with no close, auto-hide or options buttons, whereas
            /// the library's themes draw those buttons in tool window captions.
            /// </summary>
            protected override void OnPaint(PaintEventArgs e)
            {
                e.Graphics.Clear(DockPane.IsActivated ? SystemColors.ActiveCaption : SystemColors.InactiveCaption);
                TextRenderer.DrawText(e.Graphics, DockPane.CaptionText, Font, new Rectangle(4, 0, Width - 8, Height),
                    DockPane.IsActivated ? SystemColors.ActiveCaptionText : SystemColors.InactiveCaptionText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            }
        }

        private class AutoHideStrip : AutoHideStripBase
        {
            public AutoHideStrip(DockPanel panel) : base(panel) { }
            protected override int MeasureHeight() { return 0; }
            protected override Rectangle GetTabBounds(Tab tab) { return Rectangle.Empty; }
            protected override IDockContent HitTest(Point point) { return null; }
        }

        private class AutoHideWindow : DockPanel.AutoHideWindowControl
        {
            public AutoHideWindow(DockPanel panel) : base(panel) { }
        }

        private class Window : DockWindow
        {
            public Window(DockPanel panel, DockState state) : base(panel, state) { }
        }

        private class Splitter : SplitterBase
        {
            protected override int SplitterSize { get { return 4; } }
        }

        private class PaneSplitter : DockPane.SplitterControlBase
        {
            public PaneSplitter(DockPane pane) : base(pane) { }
        }

        private class Outline : DockOutlineBase
        {
            private Form _form;

            protected override void OnShow() { Update(); }
            protected override void OnClose() { if (_form != null) { _form.Close(); _form = null; } }

            private void Update()
            {
                if (_form == null)
                {
                    _form = new Form { FormBorderStyle = FormBorderStyle.None, ShowInTaskbar = false, StartPosition = FormStartPosition.Manual, BackColor = SystemColors.Highlight, Opacity = 0.4, TopMost = true };
                }
                Rectangle rect = FloatWindowBounds;
                if (DockTo is DockPane pane) rect = pane.RectangleToScreen(pane.ClientRectangle);
                else if (DockTo is DockPanel panel) rect = panel.RectangleToScreen(panel.ClientRectangle);
                _form.Bounds = rect;
                if (!_form.Visible) _form.Show();
            }
        }

        /// <summary>A square with the five docking targets (centre fills the pane).</summary>
        private class PaneIndicator : PictureBox, DockPanel.IPaneIndicator
        {
            private const int SIZE = 88, PART = 28;

            public PaneIndicator()
            {
                Size = new Size(SIZE, SIZE);
                Image = Draw(DockStyle.None);
            }

            private Rectangle Part(DockStyle style)
            {
                switch (style)
                {
                    case DockStyle.Left: return new Rectangle(0, PART + 2, PART, PART);
                    case DockStyle.Right: return new Rectangle(2 * PART + 4, PART + 2, PART, PART);
                    case DockStyle.Top: return new Rectangle(PART + 2, 0, PART, PART);
                    case DockStyle.Bottom: return new Rectangle(PART + 2, 2 * PART + 4, PART, PART);
                    case DockStyle.Fill: return new Rectangle(PART + 2, PART + 2, PART, PART);
                }
                return Rectangle.Empty;
            }

            private static readonly DockStyle[] STYLES = { DockStyle.Left, DockStyle.Right, DockStyle.Top, DockStyle.Bottom, DockStyle.Fill };

            private Image Draw(DockStyle highlight)
            {
                Bitmap bmp = new Bitmap(SIZE, SIZE);
                using (Graphics g = Graphics.FromImage(bmp))
                    foreach (DockStyle s in STYLES)
                    {
                        g.FillRectangle(s == highlight ? SystemBrushes.Highlight : SystemBrushes.Control, Part(s));
                        g.DrawRectangle(SystemPens.ControlDarkDark, Part(s).X, Part(s).Y, PART - 1, PART - 1);
                    }
                return bmp;
            }

            public GraphicsPath DisplayingGraphicsPath
            {
                get
                {
                    GraphicsPath path = new GraphicsPath();
                    foreach (DockStyle s in STYLES) path.AddRectangle(Part(s));
                    return path;
                }
            }

            public DockStyle HitTest(Point pt)
            {
                if (!Visible) return DockStyle.None;
                pt = PointToClient(pt);
                foreach (DockStyle s in STYLES) if (Part(s).Contains(pt)) return s;
                return DockStyle.None;
            }

            private DockStyle _status = DockStyle.None;
            public DockStyle Status
            {
                get { return _status; }
                set { if (_status != value) { _status = value; Image = Draw(value); } }
            }
        }

        /// <summary>One docking target at an edge of the dock panel.</summary>
        private class PanelIndicator : PictureBox, DockPanel.IPanelIndicator
        {
            private readonly DockStyle _style;

            public PanelIndicator(DockStyle style)
            {
                _style = style;
                Size = new Size(28, 28);
                BackColor = SystemColors.Control;
                BorderStyle = BorderStyle.FixedSingle;
            }

            public DockStyle DockStyle { get { return _style; } }

            private DockStyle _status = DockStyle.None;
            public DockStyle Status
            {
                get { return _status; }
                set { _status = value; BackColor = value == _style ? SystemColors.Highlight : SystemColors.Control; }
            }

            public DockStyle HitTest(Point pt)
            {
                return Visible && ClientRectangle.Contains(PointToClient(pt)) ? _style : DockStyle.None;
            }
        }
    }
}
