namespace GardeFen.BaseAddin
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;
    using SolidEdge.Framework.Interop;

    /// <summary>The edge-bar pages an add-in has added to the host, one control each.</summary>
    public class EdgeBarController
    {
        private readonly SolidEdgeAddIn _addIn;
        private readonly List<EdgeBarPage> _pages = new List<EdgeBarPage>();

        public EdgeBarController(SolidEdgeAddIn addIn)
        {
            _addIn = addIn;
        }

        public IEnumerable<EdgeBarPage> EdgeBarPages => _pages.ToList();

        /// <summary>
        /// Asks the host for a page of the document and creates the control inside it. The control
        /// is told its document, then raises AfterInitialize.
        /// </summary>
        public T Add<T>(GardeFen.BaseAddIn.EdgeBarPageConfiguration configuration, SolidEdgeDocument document) where T : Control, new()
        {
            var bar = _addIn.AddIn as ISolidEdgeBarEx;
            if (bar == null)
                throw new InvalidOperationException("The host's add-in object has no edge bar.");
            var resourceFile = _addIn.GetType().Assembly.Location;
            var hWnd = bar.AddPageEx(document, resourceFile, configuration.NativeImageId, configuration.Tootip ?? configuration.Caption, 0);
            var parent = Control.FromHandle(new IntPtr(hWnd));

            var control = new T();
            control.Dock = DockStyle.Fill;
            var page = new EdgeBarPage(this, control, document, hWnd, configuration);
            _pages.Add(page);

            var edgeBarControl = control as EdgeBarControl;
            if (edgeBarControl != null)
                edgeBarControl.AttachTo(page);
            if (parent != null)
            {
                if (!string.IsNullOrEmpty(configuration.Caption))
                    parent.Text = configuration.Caption;
                parent.Controls.Add(control);
            }
            edgeBarControl?.RaiseAfterInitialize();
            return control;
        }

        /// <summary>Brings the page of the given window handle to the front of the document's edge bar.</summary>
        public void SetActivePage(SolidEdgeDocument document, int hWnd)
        {
            var bar = _addIn.AddIn as ISolidEdgeBarEx;
            bar?.SetActivePage(document, hWnd, 0);
            foreach (var page in _pages.Where(p => p.Handle == hWnd))
                (page.Control as EdgeBarControl)?.RaisePageSelected();
        }

        /// <summary>A licence feature was checked in by the host: every page's control is told.</summary>
        public void CheckInLicense(string featureName)
        {
            foreach (var control in _pages.Select(p => p.Control).OfType<EdgeBarControl>())
                control.RaiseCheckInLicense(featureName);
        }

        public void CheckOutLicense(string featureName)
        {
            foreach (var control in _pages.Select(p => p.Control).OfType<EdgeBarControl>())
                control.RaiseCheckOutLicense(featureName);
        }

        internal IEnumerable<EdgeBarPage> PagesOf(object document) => _pages.Where(p => ReferenceEquals(p.Document, document)).ToList();

        internal void Remove(EdgeBarPage page)
        {
            _pages.Remove(page);
            var bar = _addIn.AddIn as ISolidEdgeBarEx;
            try
            {
                bar?.RemovePage(page.Document, page.Handle, 0);
            }
            finally
            {
                page.Control.Dispose();
            }
        }

        internal void RemoveAllPages()
        {
            foreach (var page in _pages.ToList())
                Remove(page);
        }
    }

    /// <summary>One page of the edge bar: the host window it lives in and the add-in's control.</summary>
    public class EdgeBarPage
    {
        internal EdgeBarPage(EdgeBarController controller, Control control, SolidEdgeDocument document, int hWnd, GardeFen.BaseAddIn.EdgeBarPageConfiguration configuration)
        {
            Controller = controller;
            Control = control;
            Document = document;
            Handle = hWnd;
            Configuration = configuration;
        }

        public EdgeBarController Controller { get; }

        public Control Control { get; }

        public SolidEdgeDocument Document { get; }

        public int Handle { get; }

        public GardeFen.BaseAddIn.EdgeBarPageConfiguration Configuration { get; }
    }

    /// <summary>
    /// Base of an add-in's edge-bar control: its document and the page events. Selection follows
    /// the control's visibility in the host's page, focus its Enter/Leave.
    /// </summary>
    public class EdgeBarControl : UserControl
    {
        public event EventHandler AfterInitialize;
        public event EventHandler PageSelected;
        public event EventHandler PageUnSelected;
        public event EventHandler PageGotFocus;
        public event EventHandler PageLostFocus;
        public event EventHandler<ThemeChangedEventArgs> ThemeChanged;
        public event EventHandler<string> CheckInLicense;
        public event EventHandler<string> CheckOutLicense;

        private bool _selected;

        public EdgeBarControl()
        {
            Enter += (s, e) => PageGotFocus?.Invoke(this, EventArgs.Empty);
            Leave += (s, e) => PageLostFocus?.Invoke(this, EventArgs.Empty);
        }

        public SolidEdgeDocument Document { get; private set; }

        public EdgeBarPage EdgeBarPage { get; private set; }

        /// <summary>Whether the add-in works in this page (set by the add-in's control).</summary>
        public bool AddInActive { get; set; }

        /// <summary>While set, the control's handlers ignore host events.</summary>
        public bool LockEvents { get; set; }

        public bool IsHighDPIMode { get; set; }

        /// <summary>The page's tooltip in the host's edge bar.</summary>
        public string ToolTip { get; set; }

        internal void AttachTo(EdgeBarPage page)
        {
            EdgeBarPage = page;
            Document = page.Document;
        }

        internal void RaiseAfterInitialize() => AfterInitialize?.Invoke(this, EventArgs.Empty);

        internal void RaisePageSelected()
        {
            _selected = true;
            PageSelected?.Invoke(this, EventArgs.Empty);
        }

        internal void RaiseCheckInLicense(string feature) => CheckInLicense?.Invoke(this, feature);

        internal void RaiseCheckOutLicense(string feature) => CheckOutLicense?.Invoke(this, feature);

        /// <summary>Raised by the add-in when the host's colour scheme changes.</summary>
        public void RaiseThemeChanged(int fromTheme, int toTheme) => ThemeChanged?.Invoke(this, new ThemeChangedEventArgs(fromTheme, toTheme));

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (EdgeBarPage == null)
                return;
            if (Visible && !_selected)
            {
                _selected = true;
                PageSelected?.Invoke(this, EventArgs.Empty);
            }
            else if (!Visible && _selected)
            {
                _selected = false;
                PageUnSelected?.Invoke(this, EventArgs.Empty);
            }
        }
    }

    public class ThemeChangedEventArgs : EventArgs
    {
        public ThemeChangedEventArgs(int fromTheme, int toTheme)
        {
            this.fromTheme = fromTheme;
            this.toTheme = toTheme;
        }

        public int fromTheme { get; }

        public int toTheme { get; }
    }
}

namespace GardeFen.BaseAddIn
{
    /// <summary>How a page looks in the host's edge bar.</summary>
    public class EdgeBarPageConfiguration
    {
        public string Caption { get; set; }
        public int Index { get; set; }
        public int NativeImageId { get; set; }
        public string Title { get; set; }
        public string Tootip { get; set; }
    }
}
