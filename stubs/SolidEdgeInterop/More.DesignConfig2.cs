// Stand-in declarations (CAD host) for 002_GardeFen's rules engine and add-in class: the host
// members its actions and host helpers call beside those of More.DesignConfig.cs.
namespace SolidEdge.Framework.Interop
{
    /// <summary>The mode the host's component-placement dialog opens in (the add-in's handler takes it and ignores it).</summary>
    public enum eCPDMode
    {
    }
}

namespace SolidEdge.Framework.Interop
{
    /// <summary>The host states the application indexer (Application[n]) answers; the add-in waits for "idle".</summary>
    public enum SeAppIdleConstants
    {
        seAppIdleConstantsWaitingIdle = 1,
    }
}

namespace SolidEdge.Constants
{
    /// <summary>Host commands the add-in starts with Application.StartCommand (views, fit, redraw, pack and go, show all).
    /// The numbers are the stand-in's own, above the range of add-in command ids.</summary>
    public enum SolidEdgeCommandConstants
    {
        SeViewIso = 0x10001,
        SeViewZoomToFit,
        SeToolsVisibilityDeleteAll,
        seCmdViewIsoRight,
        seCmdFitView,
        seCmdViewRedraw,
        seCmdPackAndGo,
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface Properties
    {
        /// <summary>The property of this set with the given numeric id (PropertyIDs: title 2, subject 3, author 4…, per set); null when the set has none.</summary>
        Property PropertyByID(object PropertyID);
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface View
    {
        /// <summary>Writes the view as an image file of the given size in pixels.</summary>
        void SaveAsImage(string FileName, object Width = null, object Height = null, object AltViewStyle = null, object Resolution = null, object ColorDepth = null, SeImageQualityType ImageQuality = SeImageQualityType.seImageQualityLow, bool Invert = false);
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface Application
    {
        /// <summary>Whether the application is in the given state (SeAppIdleConstants).</summary>
        [System.Runtime.CompilerServices.IndexerName("Default")] bool this[int State] { get; }
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface Layer
    {
        void ShowEverywhere();
        void HideEverywhere();
    }

    public partial interface Reference
    {
        /// <summary>The occurrence (or sub-occurrence) that holds the referenced entity.</summary>
        object ImmediateParent { get; }
    }

    public partial interface variable
    {
        bool Suppress { get; set; }
    }
}

namespace SolidEdge.Assembly.Interop
{
    public partial interface Occurrence
    {
        SolidEdge.Framework.Interop.Application Application { get; }
    }

    public partial interface Occurrences
    {
        /// <summary>The assembly document the occurrences belong to.</summary>
        object Parent { get; }
    }

    public partial interface AssemblyFamilyMember
    {
        string MemberName { get; }
        /// <summary>Sets the member's value of a variable (the variable object of the family).</summary>
        void SetVariableValue(object Variable, double Value);
    }
}

namespace SolidEdge.Part.Interop
{
    public partial interface AdjustableDefinition
    {
        void GetAdjustables(out int NumberOfAdjustables, ref System.Array Variables, ref System.Array Relations);
    }

    public partial interface WeldmentModel
    {
        void GetPhysicalProperties(out int Status, out double Volume, out double Area, out double Mass, System.Array CenterOfGravity, System.Array CenterOfVolume, System.Array GlobalMomentsOfInteria, System.Array PrincipalMomentsOfInteria, System.Array PrincipalAxes, System.Array RadiiOfGyration, out double RelativeAccuracyAchieved);
        void ComputePhysicalProperties(double Density, double Accuracy, double WeldmentGap, out double Volume, out double Area, out double Mass, System.Array CenterOfGravity, System.Array CenterOfVolume, System.Array GlobalMomentsOfInteria, System.Array PrincipalMomentsOfInteria, System.Array PrincipalAxes, System.Array RadiiOfGyration, out double RelativeAccuracyAchieved, out int Status);
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface Layers : System.Collections.IEnumerable
    {
        int Count { get; }
    }
}

namespace SolidEdge.Draft.Interop
{
    public partial interface Sheet
    {
        SolidEdge.Framework.Interop.Application Application { get; }
        /// <summary>The draft document the sheet belongs to.</summary>
        object Parent { get; }
        DrawingViews DrawingViews { get; }
        LineStrings2d LineStrings2d { get; }
        Circles2d Circles2d { get; }
        SolidEdge.Framework.Interop.Layers Layers { get; }
        /// <summary>The background sheet shown behind this one.</summary>
        Sheet Background { get; set; }
        bool BackgroundVisible { get; set; }
        void ArrangeDimensionsInSelectSet(double Spacing, bool Stack);
    }

    public partial interface SheetSetup
    {
        PaperSizeConstants SheetSizeOption { get; set; }
    }

    public partial interface Sections
    {
        Section WorkingSection { get; }
        Section BackgroundSection { get; }
    }

    public partial interface LineStrings2d
    {
        /// <summary>A line string through NumPoints points given as x, y pairs (metres).</summary>
        object AddByPoints(int NumPoints, ref System.Array Points);
    }

    public partial interface Circles2d
    {
        object AddByCenterRadius(double x, double y, double Radius);
    }
}

namespace SolidEdge.Assembly.Interop
{
    public partial interface Occurrence
    {
        /// <summary>The occurrence's custom property of that name (the text it holds).</summary>
        [System.Runtime.CompilerServices.IndexerName("CustomPropertyValue")]
        string this[string CustomPropertyName] { get; set; }
    }
}

namespace SolidEdge.Part.Interop
{
    public partial interface Model
    {
        /// <summary>The physical properties last computed for the body (Status 0: none computed yet).</summary>
        void GetPhysicalProperties(out int Status, out double Density, out double Accuracy, out double Volume, out double Area, out double Mass, System.Array CenterOfGravity, System.Array CenterOfVolume, System.Array GlobalMomentsOfInteria, System.Array PrincipalMomentsOfInteria, System.Array PrincipalAxes, System.Array RadiiOfGyration, out double RelativeAccuracyAchieved);
        void ComputePhysicalProperties(double Density, double Accuracy, out double Volume, out double Area, out double Mass, System.Array CenterOfGravity, System.Array CenterOfVolume, System.Array GlobalMomentsOfInteria, System.Array PrincipalMomentsOfInteria, System.Array PrincipalAxes, System.Array RadiiOfGyration, out double RelativeAccuracyAchieved, out int Status);
    }
}

namespace SolidEdge.Framework.Interop
{
    public partial interface MatTable
    {
        void GetPSMGaugeInfoForDoc(object pDocument, out string GaugeName, out string GaugeFilePath, out int MTLUsingExcel, out string MTLGaugeTableName, out int DOCUsingExcel, out string DOCGaugeTableName, out int CountBendRadiusValues, out int CountBendAngleValues, out int CountNFValues);
        void GetDefaultGageFileName(out string GageFileName);
        bool PerformGageDataValidation(string GageFileName, string GageTableName, string GageName);
        void ApplyGageFromGageTableToDoc(object pDocument, string GageName, string GageTableName);
        void ApplyGageFromGageTableToInternalComponents(object pAssemblyDocument, int NumComponents, ref System.Array Components, string GageName, string GageTableName);
        void ApplyMaterialToInternalComponents(object pAssemblyDocument, int NumComponents, ref System.Array Components, string MaterialName, string LibraryName);
    }
}
