// The player page's fields that none of its pieces declares: the edge-bar control, the browser and
// its proxy, the rules runner, the web folders, the measure/model picker, the texts and the
// designer controls InitializeComponent creates; and the result of a form rendering
// (WebPageRenderer), as GetWebPage fills it and DoRender reads it.
namespace GardeFen.DesignConfigAddin.WizardPages
{
    using System;
    using System.Collections.Generic;
    using System.Threading.Tasks;
    using System.Windows.Forms;
    using GardeFen.DesignConfigAddin.Engine;
    using GardeFen.DesignConfigAddin.Managers;
    using GardeFen.DesignConfigAddin.Web;

    public partial class ucPagePlayer
    {
        private MyEdgeBarControl Main;
        private Control _browser;
        private IWebBrowserProxy _webBrowser;
        private ExpressRunner _runner;
        private string _webTemplatePath;
        private string _webTargetPath;
        private Task _webRenderer;
        private MousePickerManager _picker;
        private List<object> PickedObjects;

        private string lng_pageDesc;
        private string lng_config_rule_errors;
        private string lng_config_compiler_error;
        private string lng_config_val_error;
        private string lng_cant_write_css;
        private string lng_cant_write_img;
        private string lng_header_player;
        private string lng_header_report;
        private string lng_web_btn_config;
        private string lng_web_tip_config;
        private string Lng_StatusBar_Dist_PickFirstPoint = "Distance: pick the first point";
        private string Lng_StatusBar_Dist_PickSecondPoint = "Distance: pick the second point";
        private string Lng_StatusBar_Angl_PickFirstPoint = "Angle: pick the first point";
        private string Lng_StatusBar_Angl_PickSecondPoint = "Angle: pick the second point";
        private string Lng_StatusBar_Modl_PickSingleModel = "Pick a model";
        private string Lng_StatusBar_Modl_PickMultiModel = "Pick the models, then right-click to end";

        private System.ComponentModel.IContainer components = null;
        private Panel panelPlayer;
        private Panel panelPlayerHeader;
        private Button btnProfile;
        private Button btnReload;
        private Button btnHelp;
        private Label lblConfigProcess;
        private ToolTip toolTip1;
        private OpenFileDialog openFileDialog1;
        private SaveFileDialog saveFileDialog1;

        private partial class WebPageRenderer
        {
            /// <summary>The player template the form goes into.</summary>
            public string PlayerFile;
            /// <summary>The fields' state after initial, implied and visibility values are computed.</summary>
            public Dictionary<string, WebFormFieldState> FormState;
            /// <summary>The form's HTML controls.</summary>
            public string HtmlControls;
            /// <summary>The page shown instead of the form when a step failed.</summary>
            public string HtmlErrorPage;
            public bool IsOk;
            public Exception Exception;
        }
    }
}
