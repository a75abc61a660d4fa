/*
 * Holds window positions, sizes, maximized flags and splitter widths for the add-in's editor and
 * picker forms. These are public fields and properties, so the whole object can be written to the
 * XML settings file and read back.
 */
using System.Drawing;

namespace GardeFen.DesignConfigAddin.Models
{
    //survives between sessions stored in disk as xml
    public class UserSettings
    {
        public Point ExpEditor_Location;
        public Size ExpEditor_Size;
        /// <summary>
        /// This is the splitter position of the expression editor. Unlike the three splitter
        /// properties below, it has no default and starts at 0.
        /// </summary>
        public int ExpEditor_Splitter;
        public bool ExpEditor_Max;

        public Point ConnStrEditor_Location;
        public Size ConnStrEditor_Size;
        public bool ConnStrEditor_Max;

        public Point FormProp_Location;
        public Size FormProp_Size;
        public bool FormProp_Max;

        public Point FormVar_Location;
        public Size FormVar_Size;
        public bool FormVar_Max;

        public Point FormModel_Location;
        public Size FormModel_Size;
        public bool FormModel_Max;

        public Point FormPlacePart_Location;
        public Size FormPlacePart_Size;
        public bool FormPlacePart_Max;

        public Point FormViewConfig_Location;
        public Size FormViewConfig_Size;
        public bool FormViewConfig_Max;


        public Point FormCodeLoop_Location;
        public Size FormCodeLoop_Size;
        public bool FormCodeLoop_Max;

        public Point FormValue_Location;
        public Size FormValue_Size;
        public bool FormValue_Max;

        public Point FormCallSubConfig_Location;
        public Size FormCallSubConfig_Size;
        public bool FormCallSubConfig_Max;

        public Point FormActionTags_Location;
        public Size FormActionTags_Size;
        public bool FormActionTags_Max;

        /// <summary>
        /// Picker forms keep only position and size, with no maximized flag.
        /// </summary>
        public Point FormMaterialPicker_Location;
        public Size FormMaterialPicker_Size;

        public Point FormModelPicker_Location;
        public Size FormModelPicker_Size;

        public Point FormFacestylePicker_Location;
        public Size FormFacestylePicker_Size;

        public Point FormFormatPicker_Location;
        public Size FormFormatPicker_Size;

        public Point FormFoamemberPicker_Location;
        public Size FormFoamemberPicker_Size;

        /// <summary>
        /// Only some sizes get defaults here. Every other size and every location starts with zero
        /// width, height and coordinates.
        /// </summary>
        public UserSettings()
        {
            InputSplitter = 150;
            RulesSplitter = 150;
            ActionSplitter = 150;

            ExpEditor_Size = new Size(640, 480);
            FormProp_Size = new Size(400, 400);
            FormVar_Size = new Size(500, 400);
            FormModel_Size = new Size(400, 400);
            FormPlacePart_Size = new Size(450, 450);
            FormValue_Size = new Size(300, 300);
            FormCallSubConfig_Size = new Size(640, 480);
        }

        /// <summary>
        /// These three are properties rather than fields. Their defaults of 150 are set in the
        /// constructor above.
        /// </summary>
        public int InputSplitter { get; set; }
        public int RulesSplitter { get; set; }
        public int ActionSplitter { get; set; }
    }
}
