/*
 * Supplies the application's shared display texts and fixed values. Display texts come from a
 * localization function registered with SetLocalizationSource. Every localized property and
 * dictionary calls that function on each read. When no function is set, or the function throws,
 * the key itself is returned, so anything read before registration shows raw keys. Dictionary
 * properties build new instances on every access, so callers may modify them freely, and each read
 * reflects the localization in effect at that moment. The remaining public static fields hold
 * fixed names, extensions, resource paths, tolerances and identifiers; some are writable at run
 * time, such as AppName, which ReportsTemplateSTRIDs substitutes into its texts.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using PartCompare.Domain.Enumerations;
using SolidEdge.Constant.Interop;
using DocumentStatus = SolidEdge.Constant.Interop.DocumentStatus;
using PhysicalPropertiesStatusConstants = SolidEdge.Part.Interop.PhysicalPropertiesStatusConstants;

namespace PartCompare
{
    public static class AppConstants
    {
        /// <summary>
        /// Maps a resource key to its display text. It stays null until SetLocalizationSource runs.
        /// GetLocalization reads it on every access without caching or locking, so a replacement
        /// takes effect on the next property read.
        /// </summary>
        static Func<string, string> _localizationSource;

        /// <summary>
        /// Like the other plain string properties below, this passes its own name as the key on
        /// every read, so with no source set it returns "BooleanOperationOnSolidFailed" unchanged.
        /// </summary>
        public static string BooleanOperationOnSolidFailed
        {
            get { return GetLocalization(nameof(BooleanOperationOnSolidFailed)); }
        }

        public static string CompareAtPartLevel
        {
            get { return GetLocalization(nameof(CompareAtPartLevel)); }
        }
        public static string CriticalError
        {
            get { return GetLocalization(nameof(CriticalError)); }
        }

        public static string DefaultTitle
        {
            get { return GetLocalization(nameof(DefaultTitle)); }
        }

        #region ReportsTemplates

        /// <summary>
        /// Maps each of the seven standard view directions to a localized caption; the same STRID
        /// keys also appear in ReportsTemplateSTRIDs. A new dictionary is built on every read, so a
        /// caller's edits never reach later reads.
        /// </summary>
        public static Dictionary<CommonViews, string> WordReport_View_Names =>
            new Dictionary<CommonViews, string>
            {
                {CommonViews.ISO, GetLocalization("STRID_ISO_View")},
                {CommonViews.FrontView, GetLocalization("STRID_Front_View")},
                {CommonViews.TopView, GetLocalization("STRID_Top_View")},
                {CommonViews.LeftSideView, GetLocalization("STRID_Left_Side_View")},
                {CommonViews.BackView, GetLocalization("STRID_Back_View")},
                {CommonViews.BottomView, GetLocalization("STRID_Bottom_View")},
                {CommonViews.RightSideView, GetLocalization("STRID_Right_Side_View")},
            };


        /// <summary>
        /// Looks colors up by their localized names. The keys come from the localization source, so
        /// if two colors translate to the same text, the collection initializer throws
        /// ArgumentException on read. With no source set, the keys are the distinct STRID strings,
        /// such as "STRID_Standard_Color_Red".
        /// </summary>
        public static Dictionary<String, Color> dictionaryTextColor =>
            new Dictionary<string, Color>
            {
                {GetLocalization("STRID_Standard_Color_Black"), Color.Black},
                {GetLocalization("STRID_Standard_Color_Blue"), Color.Blue},
                {GetLocalization("STRID_Standard_Color_Lime"), Color.Lime},
                {GetLocalization("STRID_Standard_Color_Cyan"), Color.Cyan},
                {GetLocalization("STRID_Standard_Color_Red"), Color.Red},
                {GetLocalization("STRID_Standard_Color_Fuchsia"), Color.Fuchsia},
                {GetLocalization("STRID_Standard_Color_Yellow"), Color.Yellow},
                {GetLocalization("STRID_Standard_Color_White"), Color.White},
                {GetLocalization("STRID_Standard_Color_Navy"), Color.Navy},
                {GetLocalization("STRID_Standard_Color_Green"), Color.Green},
                {GetLocalization("STRID_Standard_Color_Teal"), Color.Teal},
                {GetLocalization("STRID_Standard_Color_Maroon"), Color.Maroon},
                {GetLocalization("STRID_Standard_Color_Purple"), Color.Purple},
                {GetLocalization("STRID_Standard_Color_Olive"), Color.Olive},
                {GetLocalization("STRID_Standard_Color_Gray"), Color.Gray},
                {GetLocalization("STRID_Standard_Color_Brown"), Color.Brown}
            };

        /// <summary>
        /// Gives each interop document status a display name looked up under a short key. For
        /// example, igStatusInWork uses the key "InWork" and, with no source set, displays as
        /// "InWork".
        /// </summary>
        public static Dictionary<DocumentStatus, string> DocumentStatus_Names =>
            new Dictionary<DocumentStatus, string>
            {
                {DocumentStatus.igStatusAvailable, GetLocalization("Available")},
                {DocumentStatus.igStatusBaselined, GetLocalization("Baselined")},
                {DocumentStatus.igStatusInReview, GetLocalization("InReview")},
                {DocumentStatus.igStatusInWork, GetLocalization("InWork")},
                {DocumentStatus.igStatusObsolete, GetLocalization("Obsolete")},
                {DocumentStatus.igStatusReleased, GetLocalization("Released")},
                {DocumentStatus.igStatusUnknown, GetLocalization("Unknown")},
            };
        /// <summary>
        /// Each key is the enum member's own name obtained through ToString, so the Model status is
        /// looked up under "sePhysicalPropertiesStatus_Model"; with no source set, that name is
        /// also the displayed text.
        /// </summary>
        public static Dictionary<PhysicalPropertiesStatusConstants, string> PhysicalPropertiesStatus_Names =>
            new Dictionary<PhysicalPropertiesStatusConstants, string>
            {
                {
                    PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_Model,
                    GetLocalization(PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_Model.ToString())
                },
                {
                    PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None,
                    GetLocalization(PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None.ToString())
                },
                {
                    PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_User,
                    GetLocalization(PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_User.ToString())
                }
            };

        public static string NA
        {
            get { return GetLocalization(nameof(NA)); }
        }


        /// <summary>
        /// Unlike the properties above, the report labels use fixed STRID keys rather than their
        /// own property names; for example, ReportTitleModel_CreatedOn resolves "STRID_Created_On".
        /// Renaming one of these properties therefore leaves its lookup key unchanged.
        /// </summary>
        public static string ReportTitleModel_ReportName => GetLocalization("STRID_Report_Name");
        public static string ReportTitleModel_ReferenceDocument => GetLocalization("STRID_Reference_Document");
        public static string ReportTitleModel_ModifiedDocument => GetLocalization("STRID_Modified_Document");
        public static string ReportTitleModel_CreatedOn => GetLocalization("STRID_Created_On");
        public static string ReportTitleModel_CreatedBy => GetLocalization("STRID_Created_By");

        /// <summary>
        /// Option labels resolve under their own STRID keys. Several of these keys, such as
        /// STRID_Volumetric_Tolerance, also appear in ReportsTemplateSTRIDs, where the same text
        /// also goes through the AppName substitution; here it does not.
        /// </summary>
        public static string ReportOptionsUsedModel_ModelsAlignment => GetLocalization("STRID_Models_Alignment");

        public static string ReportOptionsUsedModel_VolumetricTolerance => GetLocalization("STRID_Volumetric_Tolerance");

        public static string ReportOptionsUsedModel_AngularTolerance => GetLocalization("STRID_Angular_Tolerance");
        public static string ReportOptionsUsedModel_CompareGeometry => GetLocalization("STRID_Compare_Geometry");
        public static string ReportOptionsUsedModel_CompareProperties => GetLocalization("STRID_Compare_Properties");
        public static string ReportOptionsUsedModel_DocumentType => GetLocalization("STRID_Document_Type");
        /// <summary>
        /// Property and key names differ here: the reference and working coordinate system labels
        /// resolve the CS_Alignment keys.
        /// </summary>
        public static string ReportOptionsUsedModel_ReferenceCoordinateSystem => GetLocalization("STRID_Reference_CS_Alignment");
        public static string ReportOptionsUsedModel_WorkingCoordinateSystem => GetLocalization("STRID_Working_CS_Alignment");

        /// <summary>
        /// Resolves "STRID_Supplier_Part_Number" rather than the property's own name.
        /// </summary>
        public static string SupplierPartNumber => GetLocalization("STRID_Supplier_Part_Number");

        #endregion ReportsTemplates

        /// <summary>
        /// Physical property captions resolve under their property names, so "CenterOfGravity" is
        /// the key and, with no source set, also the text. They are separate from the unlocalized
        /// CenterOfGravityProperty string further down.
        /// </summary>
        public static string PhysicalProperties
        {
            get { return GetLocalization(nameof(PhysicalProperties)); }
        }
        
        public static string CenterOfGravity
        {
            get { return GetLocalization(nameof(CenterOfGravity)); }
        }

        public static string CenterOfVolume
        {
            get { return GetLocalization(nameof(CenterOfVolume)); }
        }

        public static string GlobalMomentsOfInertia
        {
            get { return GetLocalization(nameof(GlobalMomentsOfInertia)); }
        }
      
        public static string PrincipalMomentsOfInertia
        {
            get { return GetLocalization(nameof(PrincipalMomentsOfInertia)); }
        }

        public static string PrincipalAxes
        {
            get { return GetLocalization(nameof(PrincipalAxes)); }
        }

        public static string RadiiOfGyration
        {
            get { return GetLocalization(nameof(RadiiOfGyration)); }
        }
        /// <summary>
        /// Density and Accuracy are localized captions. The readonly PhysicalProperties_Density and
        /// PhysicalProperties_Accuracy strings below are fixed identifiers that never pass through
        /// the localization source.
        /// </summary>
        public static string Density
        {
            get { return GetLocalization(nameof(Density)); }
        }

        public static string Accuracy
        {
            get { return GetLocalization(nameof(Accuracy)); }
        }

        public static string Volume
        {
            get { return GetLocalization(nameof(Volume)); }
        }

        public static string Area
        {
            get { return GetLocalization(nameof(Area)); }
        }

        public static string Mass
        {
            get { return GetLocalization(nameof(Mass)); }
        }

        public static string RelativeAccuracyAchieved
        {
            get { return GetLocalization(nameof(RelativeAccuracyAchieved)); }
        }

        public static string Status
        {
            get { return GetLocalization(nameof(Status)); }
        }
        public static string CompareWorkingWithReference
        {
            get { return GetLocalization(nameof(CompareWorkingWithReference)); }
        }

        /// <summary>
        /// Exception message texts. Each read localizes again, so a message string captured before
        /// SetLocalizationSource keeps the raw key text.
        /// </summary>
        public static string ZeroThicknessPartCompareException
        {
            get { return GetLocalization(nameof(ZeroThicknessPartCompareException)); }
        }

        public static string ReportFileIsLockedException
        {
            get { return GetLocalization(nameof(ReportFileIsLockedException)); }
        }

        public static string NoGeometryTypeIsSelectedException
        {
            get { return GetLocalization(nameof(NoGeometryTypeIsSelectedException)); }
        }

        public static string CombinedModelsName
        {
            get { return GetLocalization(nameof(CombinedModelsName)); }
        }

        /// <summary>
        /// Registers the function that all localized members call. A null argument is rejected with
        /// ArgumentNullException, so once set, the source can be replaced but never cleared. The
        /// assignment is not synchronized with readers on other threads.
        /// </summary>
        public static void SetLocalizationSource(Func<string, string> source)
        {
            if (source == null)
            {
                throw new ArgumentNullException(nameof(source));
            }

            _localizationSource = source;
        }

        /// <summary>
        /// Resolves a key through the registered source. CallerMemberName supplies the calling
        /// member's name only when no argument is given, and every call here passes one explicitly.
        /// With no source, or when the source throws, the key itself is returned, so "Density"
        /// yields "Density". A null returned by the source is passed on unchanged.
        /// </summary>
        static string GetLocalization([CallerMemberName] string key = "")
        {
            if (_localizationSource == null)
            {
                return key;
            }

            try
            {
                return _localizationSource(key);
            }
            catch
            {
                return key;
            }
        }

        /// <summary>
        /// Builds the localized text table for report templates in three steps: it looks up each
        /// listed key, adds the result-geometry entry, then replaces "Solid Edge" with AppName in
        /// every value. Both dictionaries are created anew on every read.
        /// </summary>
        public static Dictionary<string,string> ReportsTemplateSTRIDs 
        {
            get 
            {
                var STRIDs = new List<string>{
                "STRID_Added_Volume",
                "STRID_Assemblies_Compare_at_Part_Level",
                "STRID_Assembly_Compare",
                "STRID_Back_View",
                "STRID_Bottom_View",
                "STRID_Common_Volume",
                "STRID_Compare_Geometry",
                "STRID_Compare_Geometry_Report",
                "STRID_Compare_Properties",
                "STRID_Created_By",
                "STRID_Created_On",
                "STRID_Document_Type",
                "STRID_Example",
                "STRID_Front_View",
                "STRID_ISO_View",
                "STRID_Left_Side_View",
                "STRID_Volumetric_Tolerance",
                "STRID_Mass_Properties",
                "STRID_Model_View_s",
                "STRID_Modified_Document",
                "STRID_Options_Used",
                "STRID_Part_Name_in_Tree_Browser",
                "STRID_Part_Type",
                "STRID_Properties_Comparison",
                "STRID_Property",
                "STRID_Reference_CS_Alignment",
                "STRID_Reference_Document",
                "STRID_Report_Name",
                "STRID_Results",
                "STRID_Right_Side_View",
                "STRID_SolidEdge_Compare_Models_Report",
                "STRID_Top_View",
                "STRID_Translated_Volume",
                "STRID_Working_CS_Alignment",
                "STRID_Removed_Volume"
                };

             // ToDictionary throws ArgumentException on a repeated key, so every entry in the list
             // must be unique. The Replace call below requires every value to be non-null; this
             // holds with no source set, because the keys themselves are returned.
             var dict = STRIDs.ToDictionary(x=>x, x=>GetLocalization(x));
             // This entry comes from the writable StrResultGeometry field, not from the
             // localization source, so it holds whatever was last assigned to that field when the
             // table is read.
             dict["STRID_ResultGeometry"] = StrResultGeometry;

                var changedDict = new Dictionary<string,string>();
                foreach (var item in dict) {
                    var modifiedValue = item.Value;
                    // The substitution is ordinal and case-sensitive. With AppName set to "X", the
                    // text "Solid Edge Compare Models Report" becomes "X Compare Models Report".
                    // With the default AppName it changes nothing. Raw keys such as
                    // "STRID_SolidEdge_Compare_Models_Report" are left untouched because they
                    // contain no space between the words.
                    modifiedValue = modifiedValue.Replace("Solid Edge", AppName);
                    changedDict[item.Key] = modifiedValue;
                }
                return changedDict;
         }
        }


       
        /// <summary>
        /// Maps each built-in property group to a table from the property's stored name to its
        /// localized caption. For example, group "ProjectInformation" with name "Document Number"
        /// yields the text for "PROPERTY_NAME_DocumentNumber". The outer keys match
        /// LocalizedGroupNames except "Custom", which has no entry here, so indexing with "Custom"
        /// throws KeyNotFoundException.
        /// </summary>
        public static Dictionary<string, Dictionary<string,string>> LocalizedPropertyNames=>
            new Dictionary<string, Dictionary<string, string>>
            {
                {
                    "SummaryInformation",
                    new Dictionary<string, string>
                        {
                            {"Title", GetLocalization("PROPERTY_NAME_Title")},
                            {"Subject", GetLocalization("PROPERTY_NAME_Subject")},
                            {"Author", GetLocalization("PROPERTY_NAME_Author")},
                            {"Comments", GetLocalization("PROPERTY_NAME_Comments")},
                            {"Template", GetLocalization("PROPERTY_NAME_Template")},
                            {"Last Save Date", GetLocalization("PROPERTY_NAME_LastSaveDate")},
                        }
                },
                {
                    "ExtendedSummaryInformation",
                    new Dictionary<string, string>
                        {
                            {"Name of Saving Application", GetLocalization("PROPERTY_NAME_NameOfSavingApplication")},
                            {"File Size", GetLocalization("PROPERTY_NAME_FileSize")},
                            {"Number of Sheets", GetLocalization("PROPERTY_NAME_NumberOfSheets")},
                            {"Number of Objects", GetLocalization("PROPERTY_NAME_NumberOfObjects")},
                            {"Status", GetLocalization("PROPERTY_NAME_Status")},
                        }
                },
                {
                    "DocumentSummaryInformation",
                    new Dictionary<string, string>
                        {
                            {"Category", GetLocalization("PROPERTY_NAME_Category")},
                            {"Manager", GetLocalization("PROPERTY_NAME_Manager")},
                            {"Company", GetLocalization("PROPERTY_NAME_Company")}
                        }
                },
                {
                    "ProjectInformation",
                    new Dictionary<string, string>
                        {
                            {"Document Number", GetLocalization("PROPERTY_NAME_DocumentNumber")},
                            {"Revision", GetLocalization("PROPERTY_NAME_Revision")},
                            {"Project Name", GetLocalization("PROPERTY_NAME_ProjectName")},
                        }
                },
                {
                    "MechanicalModeling",
                    new Dictionary<string, string>
                    {
                        {"Material", GetLocalization("PROPERTY_NAME_Material") },
                        {"Face Style", GetLocalization("PROPERTY_NAME_FaceStyle") },
                        {"Fill Style", GetLocalization("PROPERTY_NAME_FillStyle") },
                        {"Virtual Style", GetLocalization("PROPERTY_NAME_VirtualStyle") },
                        {"Coef. of Thermal Exp", GetLocalization("PROPERTY_NAME_CoefOfThermalExp") },
                        {"Thermal Conductivity", GetLocalization("PROPERTY_NAME_ThermalConductivity") },
                        {"Specific Heat", GetLocalization("PROPERTY_NAME_SpecificHeat") },
                        {"Modulus of Elasticity", GetLocalization("PROPERTY_NAME_ModulusOfElasticity") },
                        {"Poisson's Ratio", GetLocalization("PROPERTY_NAME_PoissonsRatio") },
                        {"Poission's Ratio", GetLocalization("PROPERTY_NAME_PoissionsRatio") },
                        {"Yield Stress", GetLocalization("PROPERTY_NAME_YieldStress") },
                        {"Ultimate Stress", GetLocalization("PROPERTY_NAME_UltimateStress") },
                        {"Elongation", GetLocalization("PROPERTY_NAME_Elongation") },
                    }
                }
            };

        /// <summary>
        /// Localized captions for property groups, keyed by the same internal group names,
        /// including "Custom", which also equals CustomPropertySetName.
        /// </summary>
        public static Dictionary<string, string> LocalizedGroupNames => new Dictionary<string, string>
        {
            {"SummaryInformation", GetLocalization("GROUP_NAME_SummaryInformation")},
            {"ExtendedSummaryInformation", GetLocalization("GROUP_NAME_ExtendedSummaryInformation")},
            {"DocumentSummaryInformation", GetLocalization("GROUP_NAME_DocumentSummaryInformation")},
            {"Custom", GetLocalization("GROUP_NAME_Custom")},
            {"ProjectInformation", GetLocalization("GROUP_NAME_ProjectInformation")},
            {"MechanicalModeling", GetLocalization("GROUP_NAME_MechanicalModeling")}
        };

        /// <summary>
        /// A writable product name. ReportsTemplateSTRIDs substitutes it for "Solid Edge" on each
        /// read, so an assignment changes those texts from the next read on.
        /// </summary>
        public static string AppName = "Solid Edge";
        /// <summary>
        /// A fixed en-US culture, independent of the machine's current culture, for any formatting
        /// or parsing that passes it explicitly.
        /// </summary>
        public static CultureInfo CurrentCulture = new CultureInfo("en-US");

        /// <summary>
        /// MaxComparisonSteps equals ComparisonStep6, so the last named step is also the maximum.
        /// These are static readonly fields rather than consts, so callers read their values at run
        /// time instead of compiling them in.
        /// </summary>
        public static readonly int MaxComparisonSteps = 6;
        public static readonly int ComparisonStep5 = 5;
        public static readonly int ComparisonStep6 = 6;

        public static readonly double BodyFaceTolerance = 0.01;
        public static readonly double BoxTolerance = 1e-06;

        public static readonly int DisableCloseButtonPropery = 512;
        public static readonly IntPtr HelpID = new IntPtr(100757);
        public static readonly string HelpCommandWindow = "JContextHelpByHelpID";
        /// <summary>
        /// The doubled backslash is a C# escape, so the stored path contains a single separator
        /// between General and SolidEdgeCompareModels.
        /// </summary>
        public static readonly string RegistrySettingsPath = "General\\SolidEdgeCompareModels";
        public static readonly string ContextMenuCopyItem = "Copy";
        public static readonly string ComparisonSuffix = "comparison";

        /// <summary>
        /// Each extension includes the leading dot, the same form Path.GetExtension returns, so
        /// comparisons must keep the dot.
        /// </summary>
        public static readonly string PartDocumentExtension = ".par";
        public static readonly string SheetMetalDocumentExtension = ".psm";
        public static readonly string AssemblyDocumentExtension = ".asm";
        public static readonly string DesignBodyName = "Design Body";
        public static readonly string TmpFolderName = "CompareModels";

        public static readonly string TemplateAnsiInch = "ANSI Inch";
        public static readonly string TemplateAnsiInchPart = "ansi inch part.par";
        public static readonly string TemplateAnsiInchSheetMetal = "ansi inch sheet metal.psm";
        public static readonly string TemplateAnsiInchAssembly = "ansi inch assembly.asm";

        public static readonly string MRU1RegistryKey = "MRU";
        public static readonly string MRU2RegistryKey = "MRUex";

        /// <summary>
        /// Plain unlocalized identifiers. They are distinct from the similar STRID keys, such as
        /// STRID_Added_Volume, which yield display texts.
        /// </summary>
        public static readonly string AddedVolume = "AddedVolume";
        public static readonly string RemovedVolume = "RemovedVolume";
        public static readonly string CommonVolume = "CommonVolume";
        public static readonly string TranslatedVolume = "TranslatedVolume";
        public static readonly string ModifiedVolume = "ModifiedVolume";
        public static readonly string ChangedPosition = "ChangedPosition";
        public static readonly string ChangedFaces = "ChangedFaces";
        public static readonly string UnalteredFaces = "UnalteredFaces";
        public static readonly string NewFaces = "NewFaces";

        /// <summary>
        /// Unlike the readonly fields around them, these four ids are writable static fields, so
        /// any code can change them at run time.
        /// </summary>
        public static int DefaultAddedVolumeId = -2147483636;
        public static int DefaultCommonVolumeId = -2147483612;
        public static int GlassStyleId = -2147483536;
        public static int TranslatedFaceStyleId = -2147483604;

        /// <summary>
        /// Membership is tested by exact integer value.
        /// </summary>
        public static readonly HashSet<int> ExcludedColor = new HashSet<int>
        {
            -2147483633, -2147483634, -2147483632, -2147483631
        };

        public static readonly char AssemblyNameDelimiter = '!';
        public static readonly char AssemblyTreeDelimiter = ':';

        public static readonly string PhysicalProperties_Density = "PhysicalProperties_Density";
        public static readonly string PhysicalProperties_Accuracy = "PhysicalProperties_Accuracy";

        public static readonly string PDF3DReportExtension = ".pdf";
        public static readonly string WordReportExtension = ".docx";
        public static readonly string HtmlReportExtension = ".html";

        public static readonly string ReportModel_Views3D_Reference = "reference";
        public static readonly string ReportModel_Views3D_Modified = "modified";
        public static readonly string ReportModel_Views3D_Result = "result";

        public static readonly string HTMLReport_ImageExtension = ".png";
        public static readonly string HTMLReport_JpgImageExtension = ".jpg";
        public static readonly string HTMLReport_BmpImageExtension = ".bmp";
        /// <summary>
        /// Manifest resource names: the dotted folder path followed by the file name. Moving or
        /// renaming the resource file changes the name these strings must match.
        /// </summary>
        public static readonly string HTMLReport_TransformTemplateResource = "PartCompare.Application.Reports.ReportToHTMLTransformation.xslt";
        public static readonly string HTMLReport_StyleResource = "PartCompare.Application.Reports.ReportToHTMLCssStyle.css";
        public static readonly string HTMLReport_StyleFilename = "style.css";
        public static readonly string HTMLReport_FilesDirectorySufix = "_files";

        /// <summary>
        /// Word.Application is the ProgID under which Word's COM automation object is registered.
        /// </summary>
        public static readonly string WordReport_WordApplicationRegistryKey = "Word.Application";
        public static readonly string WordReport_Template = "PartCompare.Application.Reports.ReportToWordTemplate.docx";
        /// <summary>
        /// Section and style names are plain strings and do not pass through the localization
        /// source.
        /// </summary>
        public static readonly string WordReport_Section_Title = "Title";
        public static readonly string WordReport_Section_PropertiesComparison = "PropertiesComparison";
        public static readonly string WordReport_Section_MassProperties = "MassProperties";
        public static readonly string WordReport_Section_ModelViews = "ModelViews";
        public static readonly string WordReport_Section_OptionsUsed = "OptionsUsed";
        public static readonly string WordReport_Section_AssembliesComparePartLevel = "AssembliesComparePartLevel";
        public static readonly string WordReport_Style_Normal = "Normal";

        /// <summary>
        /// Property names to leave out, repeated in many languages. Repeats such as "DocumentID"
        /// and "FriendlyUserName" are harmless, because the collection initializer calls
        /// HashSet.Add, which ignores duplicates. With the default comparer, a name is excluded
        /// only on an exact, case-sensitive match.
        /// </summary>
        public static readonly HashSet<string> ExcludedProperties = new HashSet<string>
        {
            "Keywords", "Last Author", "Číslo revize", "Total Editing Time", "Last Print Date", "Origination Date", "Number of pages", "Number of words", "Number of characters", "Application Name", "Security", "DocumentID", "Uživatelské jméno", "Místo tvorby", "Hardware", "FriendlyUserName", "Presentation Format", "Byte Count", "Hidden Objects", "Lines", "Paragraphs", "Slides", "Poznámky", "Multimedia Clips",
            "Stichwörter", "Letzer Autor", "Revisionsnummer", "Bearbeitungszeit", "Letztes Druckdatum", "Ursprungsdatum", "Seitenzahl", "Wortzahl", "Zeichenanzahl", "Anwendungsname", "Datensicherheit", "Dokument-ID", "Benutzername", "Erstellungsort", "Normteil", "Benutzeranzeigename", "Präsentationsformat", "Anzahl der Bytes", "Verdeckte Objekte", "Linien", "Absätze", "Folien", "Notizen", "Multimediaclips",
            "Parole chiave", "Ultimo autore", "Numero revisione", "Tempo totale di modifica", "Ultima data di stampa", "Data di origine", "Num. di pagine", "Num. di parole", "Num. di caratteri", "Nome applicazione", "Sicurezza", "DocumentID", "Nome_utente", "CreationLocale", "Hardware", "FriendlyUserName", "Formato di presentazione", "Totale byte", "Oggetti nascosti", "Linee", "Paragrafi", "Diapositive", "Note", "Clip Multimediali",
            "キーワード", "更新者", "改訂番号", "編集時間", "最終印刷日", "元の作成日時", "ページ数", "単語数", "文字数", "アプリケーション名", "セキュリティ", "DocumentID", "ユーザー名", "作成ロケール", "非切断部品", "FriendlyUserName", "プレゼンテーション形式", "バイト数", "非表示のスライド数", "行数", "段落数", "スライド数", "注記", "マルチメディア クリップ数",
            "키워드", "최종 작성자", "리비전 번호", "총 편집 시간", "최종 인쇄 날짜", "시작 날짜", "쪽 수", "단어 수", "문자 수", "응용 프로그램 이름", "보안", "DocumentID", "사용자 이름", "CreationLocale", "하드웨어", "FriendlyUserName", "프레젠테이션 형식", "바이트 수", "숨겨진 오브젝트", "선", "문단", "슬라이드", "노트", "멀티미디어 클립",
            "Słowa kluczowe", "Ostatni autor", "Numer rewizji", "Całkowity czas edycji", "Data ostatniego wydruku", "Data powstania", "Liczba stron", "Liczba słów", "Liczba znaków", "Nazwa aplikacji", "Zabezpieczenie", "ID dokumentu", "Nazwa użytkownika", "CreationLocale", "Części konstrukcyjne", "FriendlyUserName", "Format prezentacji", "Liczba bajtów", "Obiekty ukryte", "Linie", "Akapity", "Slajdy", "Uwagi", "Klipów multimedialnych",
            "Palavras-chave", "Último Autor", "Número da revisão", "Tempo total de edição", "Data da Última Impressão", "Data de Criação", "Número de páginas", "Número de palavras", "Número de caracteres", "Nome do aplicativo", "Segurança", "ID do Documento", "Nome do Usuário", "Local de Criação", "Ferragem", "FriendlyUserName", "Formato de Apresentação", "Contagem de Bytes", "Objetos Ocultos", "Linhas", "Parágrafos", "Slides", "Notas", "Clipes Multimídia",
            "關鍵字", "最終作者", "版本號", "總編輯時間", "上次列印日期", "建立日期", "頁數", "字數", "字元數", "應用程式名", "安全性", "文件 ID", "使用者名稱", "建立語言環境", "緊固件", "友好使用者名稱", "投影片格式", "位元組數", "隱藏物件", "列", "段落", "投影片張數", "備註", "多媒體剪輯",
            "关键字", "最终作者", "版本号", "总编辑时间", "上次打印日期", "创建日期", "页数", "字数", "字符数", "应用程序名", "安全性", "文档 ID", "用户名", "创建语言环境", "紧固件", "友好用户名", "幻灯片格式", "字节数", "隐藏对象", "行", "段落", "幻灯片张数", "备注", "多媒体剪辑",
            "Keywords", "Last Author", "Revision Number", "Total Editing Time", "Last Print Date", "Origination Date", "Number of pages", "Number of words", "Number of characters", "Application Name", "Security", "DocumentID", "Username", "CreationLocale", "Hardware", "FriendlyUserName", "Presentation Format", "Byte Count", "Hidden Objects", "Lines", "Paragraphs", "Slides", "Notes", "Multimedia Clips",
            "Palabras clave", "Último autor", "Número de revisión", "Tiempo total de edición", "Fecha de última impresión", "Fecha de origen", "Número de páginas", "Número de palabras", "Número de caracteres", "Nombre de aplicación", "Seguridad", "DocumentID", "Nombre de usuario", "CreationLocale", "Accesorios", "NombreDeUsuarioFamiliar", "Formato de presentación", "Número de bytes", "Objetos ocultos", "Líneas", "Párrafos", "Transparencias", "Notas", "Clips multimedia",
            "Ключевые слова", "Последний автор", "Номер ревизии", "Время редактирования", "Дата печати", "Дата создания", "Страниц", "Слов", "Символов", "Приложение", "Безопасность", "DocumentID", "Пользователь", "CreationLocale", "Крепежные детали", "FriendlyUserName", "Формат", "Байт", "Скрытых объектов", "Строк", "Абзацев", "Слайдов", "Примечания", "Клипов",
            "Mots-clés", "Dernier auteur", "Numéro de révision", "Temps total d'édition", "Dernière impression", "Date d'origine", "Nombre de pages", "Nombre de mots", "Nombre de caractères", "Nom de l'application", "Sécurité", "ID du document", "Nom de l'utilisateur", "Langue d'origine", "Quincaillerie", "FriendlyUserName", "Format de présentation", "Nombre d'octets", "Objets cachés", "Lignes", "Paragraphes", "Diapositives", "Notes", "Clips multimédia",
            "Kulcsszavak", "Utoljára szerkesztette", "Revíziószám", "Összes szerkesztési idő", "Utolsó nyomtatás dátuma", "Kezdési dátum", "Oldalak száma", "Szavak száma", "Karakterek száma", "Alkalmazás neve", "Biztonság", "DokumentumID", "Felhasználó", "Készítési nyelv", "Hardver", "FriendlyUserName", "Bemutató formátum", "Bájtszám", "Rejtett objektumok", "Sorok", "Bekezdések", "Diák száma", "Jegyzetek", "Multimédia klippek"
        };

        /// <summary>
        /// Stored property names used as lookup keys rather than display text.
        /// </summary>
        public static readonly string SurfaceAreaProperty = "Area";
        public static readonly string VolumeProperty = "Volume";
        public static readonly string CenterOfGravityProperty = "Center of Gravity";
        /// <summary>
        /// The backslash makes % a literal in .NET custom numeric formats, so 12.3456 formats as
        /// "12.35%". An unescaped % would scale the value by 100 and give "1234.56%".
        /// </summary>
        public static readonly string PercentFormat = "0.00\\%";
        /// <summary>
        /// Joining X, Y and Z values with this separator gives text such as "1.5, 0, 2".
        /// </summary>
        public static readonly string CoordinateSplitByComma = ", ";
        public static readonly string CustomPropertySetName = "Custom";
        public static readonly string StatusPropertyName = "Status";

        /// <summary>
        /// Lower-case view names, separate from the CommonViews members and from the localized
        /// captions in WordReport_View_Names.
        /// </summary>
        public static readonly string GetCommonViewsRequest_iso = "iso";
        public static readonly string GetCommonViewsRequest_front = "front";
        public static readonly string GetCommonViewsRequest_back = "back";
        public static readonly string GetCommonViewsRequest_left = "left";
        public static readonly string GetCommonViewsRequest_right = "right";
        public static readonly string GetCommonViewsRequest_top = "top";
        public static readonly string GetCommonViewsRequest_bottom = "bottom";

        /// <summary>
        /// Fixed coordinate and inertia labels that are never localized.
        /// </summary>
        public static readonly string XYZ = "(X, Y, Z)";
        public static readonly string IxxIyyIzz = "(Ixx, Iyy, Izz)";
        public static readonly string IxyIxzIyz = "(Ixy, Ixz, Iyz)";
        public static readonly string X1Y1Z1 = "(X1, Y1, Z1)";
        public static readonly string X2Y2Z2 = "(X2, Y2, Z2)";
        public static readonly string X3Y3Z3 = "(X3, Y3, Z3)";
        public static readonly string XCoordindate = "X";
        public static readonly string YCoordinate = "Y";
        public static readonly string ZCoordinate = "Z";

        /// <summary>
        /// Writable text that ReportsTemplateSTRIDs copies into its STRID_ResultGeometry entry, so
        /// it must be assigned before that table is read.
        /// </summary>
        public static string StrResultGeometry = "";
    }
}
