// Stand-in for SAPBusinessObjects.WPF.Viewer.CrystalReportsViewer (the Crystal Reports WPF
// viewer), a renderer: it shows the text of the report source it is given (the Crystal Reports
// stand-in's lines naming the report and its parameter values), read-only, and renders nothing.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SAPBusinessObjects.WPF.Viewer
{
    public class CrystalReportsViewer : ContentControl
    {
        public CrystalReportsViewer()
        {
            ViewerCore = new ViewerCore(this);
        }

        public Window Owner { get; set; }
        public bool ShowPrintButton { get; set; } = true;
        public ViewerCore ViewerCore { get; }
    }

    public class ViewerCore
    {
        private readonly CrystalReportsViewer _viewer;
        private object _reportSource;

        internal ViewerCore(CrystalReportsViewer viewer)
        {
            _viewer = viewer;
        }

        public object ReportSource
        {
            get { return _reportSource; }
            set
            {
                _reportSource = value;
                _viewer.Content = value == null ? null : new TextBox
                {
                    Text = value.ToString(),
                    IsReadOnly = true,
                    FontFamily = new FontFamily("Consolas, Courier New"),
                    HorizontalScrollBarVisibility = ScrollBarVisibility.Auto,
                    VerticalScrollBarVisibility = ScrollBarVisibility.Auto
                };
            }
        }
    }
}
