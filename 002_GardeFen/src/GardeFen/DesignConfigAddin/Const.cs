using System.Drawing;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// The add-in's constants:
    /// its command id, the option tags of inputs, the property lists the pickers leave out, drafting
    /// scales and the header colours of the current theme.
    /// </summary>
    public static class Const
    {
        /// <summary>The add-in's one command (bring the edge-bar page to front).</summary>
        public const int COMMAND_DESIGN_CONFIG = 1;

        /// <summary>Custom property that marks an assembly as configured by the add-in (holds its version).</summary>
        public const string Prop_SEDC = "SEDC_Version";

        // Option tags of an input (InputField.Options).
        public const string Tag_Input_ALLOWUOM = "(ALLOWUOM)";
        public const string Tag_Input_DYNIMAGE = "(DYNIMAGE)";
        public const string Tag_Input_MEASURE = "(MEASURE)";
        public const string Tag_Input_MODELPICK = "(MODELPICK)";
        public const string Tag_Input_MULTILINE = "(MULTILINE=";
        public const string Tag_Input_NOCACHE = "(NOCACHE)";

        /// <summary>Property sets the property pickers do not list.</summary>
        public static readonly string[] Def_ExcludedPropCategories = new string[0];

        /// <summary>Properties not offered for reading.</summary>
        public static readonly string[] Def_ExcludedPropProperties_Read = new string[0];

        /// <summary>Properties the host keeps itself, so not offered for writing.</summary>
        public static readonly string[] Def_ExcludedPropProperties_Write = new[]
        {
            "Application Name", "Creation Date", "Last Author", "Last Print Date", "Last Save Date",
            "Number of characters", "Number of pages", "Number of words", "Revision Number", "Security",
            "Total Editing Time", "Template"
        };

        /// <summary>Drafting scales a view may snap to, as "numerator:denominator".</summary>
        public static readonly string[] Def_CommonScales = new[] { "1:1", "1:2", "1:5", "1:10", "1:20", "1:50", "1:100", "2:1", "5:1", "10:1" };

        public static readonly Color Header_Background_Color_WhiteTheme = Color.FromArgb(230, 230, 230);
        public static readonly Color Header_Foreground_Color_WhiteTheme = Color.FromArgb(40, 40, 40);
        public static readonly Color Header_Background_Color_DarkTheme = Color.FromArgb(60, 60, 60);
        public static readonly Color Header_Foreground_Color_DarkTheme = Color.FromArgb(230, 230, 230);

        /// <summary>The current theme's header colours (set when the theme changes).</summary>
        public static Color Header_Background_Color = Header_Background_Color_WhiteTheme;
        public static Color Header_Foreground_Color = Header_Foreground_Color_WhiteTheme;

        /// <summary>How much toolbar icons are brightened on a dark theme.</summary>
        public const float Icon_Brighten_Factor_DarkTheme = 0.6f;
    }
}
