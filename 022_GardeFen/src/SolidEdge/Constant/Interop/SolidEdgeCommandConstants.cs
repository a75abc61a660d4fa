/*
 * Defines named int constants for commands: one enum each for the sheet-metal, simplify, studio,
 * tubing and weldment environments, one enum of se-prefixed general entries, and one two-value
 * flag enum. Every member has an explicit value, so reordering members changes nothing, but
 * editing a number changes what every user of that member gets. The enums are separate types, so
 * comparing a member of one with a member of another needs a cast to int on both sides. Many
 * command names that recur across enums keep the same number, but not all, and one number can name
 * unrelated commands in different enums.
 */
namespace SolidEdge.Constant.Interop
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Largest enum in the file, named by environment, menu and command. Its underlying type is int
    /// and it has no FlagsAttribute, so casting any int to this type compiles even when no member
    /// holds that value; Enum.IsDefined is how such an unknown number can be detected before it is
    /// used.
    /// </summary>
    public enum SheetMetalCommandConstants
    {

        SheetMetalFileNew = 57600,

        SheetMetalFileOpen = 57601,

        /// <summary>
        /// Save is declared before Close although its value, 57603, is one above Close's 57602;
        /// because every value is explicit, position in the list has no effect.
        /// </summary>
        SheetMetalFileSave = 57603,

        SheetMetalFileClose = 57602,

        SheetMetalFilePrint = 57607,

        SheetMetalFileSend = 40002,

        SheetMetalFileRoutingSlip = 40003,

        SheetMetalFileSaveAs = 57604,

        SheetMetalFileSaveAll = 40008,

        /// <summary>
        /// 58000 is also StudioFileSaveAsImage, TubingFileSaveAsImage and WeldmentFileSaveAsImage,
        /// so this command keeps one number in every enum that has it.
        /// </summary>
        SheetMetalFileSaveAsImage = 58000,

        SheetMetalFileProperties = 40001,

        SheetMetalFileExit = 57665,

        SheetMetalFileCloseandReturn = 40013,

        SheetMetalFileSaveCopy = 57611,

        SheetMetalFileRevert = 40011,

        SheetMetalEditCut = 57635,

        SheetMetalEditCopy = 57634,

        SheetMetalEditPaste = 57637,

        SheetMetalEditUndo = 57643,

        SheetMetalEditRedo = 57644,

        SheetMetalEditDelete = 40212,

        SheetMetalEditBinder = 33090,

        SheetMetalFormatFormatView = 40215,

        SheetMetalFormatPartPainter = 40314,

        SheetMetalFormatStyle = 25030,

        SheetMetalFormatWireFrame = 58110,

        SheetMetalFormatShaded = 58106,

        SheetMetalFormatVisibleandHiddenEdges = 58108,

        SheetMetalFormatVisibleEdges = 58109,

        SheetMetalFormatShadedwithVisibleEdges = 58107,

        /// <summary>
        /// 45000 is the select tool in every environment enum here and is also shared by four names
        /// in SolidEdgeCommandConstants, so comparing an int against 45000 matches the selection
        /// command whichever environment it came from.
        /// </summary>
        SheetMetalToolsSelectTool = 45000,

        SheetMetalToolsUpdateRelationships = 40235,

        SheetMetalToolsToDoList = 25055,

        SheetMetalToolsEdgeBar = 32899,

        SheetMetalToolsConstruction = 45039,

        SheetMetalToolsConstructionDisplay = 45040,

        SheetMetalToolsAutomaticUpdate = 40238,

        SheetMetalToolsUpdateAllLinks = 40236,

        SheetMetalToolsMeasureDistance = 25070,

        SheetMetalToolsMeasureMinimumDistance = 40276,

        SheetMetalToolsMeasureAngle = 25071,

        SheetMetalToolsInquireElement = 25072,

        SheetMetalToolsPhysicalProperties = 25038,

        SheetMetalToolsVariables = 25036,

        SheetMetalToolsAttachProperties = 40271,

        SheetMetalToolsPropertyTables = 40272,

        SheetMetalToolsQueryProperties = 40273,

        SheetMetalToolsShowProperties = 40274,

        SheetMetalToolsMacro = 25040,

        SheetMetalToolsCustomize = 40010,

        SheetMetalToolsOptions = 25042,

        SheetMetalToolsAddInManager = 40016,

        SheetMetalToolsInterPartManager = 40277,

        SheetMetalViewZoomArea = 25049,

        SheetMetalViewZoom = 32820,

        /// <summary>
        /// 32821 means Fit here and in the simplify and weldment enums, but
        /// StudioViewRotateNegativeX and TubingViewRotateNegativeX use the same number, so a raw
        /// 32821 cannot be turned back into a name without knowing which enum it belongs to.
        /// </summary>
        SheetMetalViewFit = 32821,

        SheetMetalViewPan = 32818,

        SheetMetalViewNamedViews = 25053,

        SheetMetalViewPerspective = 32823,

        SheetMetalViewShade = 32824,

        SheetMetalViewToolbars = 40009,

        SheetMetalViewRefreshWindow = 32876,

        SheetMetalViewRotate = 45027,

        SheetMetalViewSpinAbout = 45028,

        SheetMetalViewCommonViews = 45029,

        SheetMetalViewLookatFace = 45030,

        SheetMetalViewAlignEdge = 45031,

        SheetMetalViewPreviousView = 25046,

        SheetMetalViewSharpen = 58100,

        SheetMetalViewClipping = 58105,

        SheetMetalViewSetClippingPlanes = 58104,

        SheetMetalViewBackView = 45079,

        SheetMetalViewBottomView = 33110,

        SheetMetalViewDimetricView = 45078,

        SheetMetalViewFrontView = 32811,

        SheetMetalViewISOView = 32810,

        SheetMetalViewLeftView = 33109,

        SheetMetalViewRightView = 32812,

        SheetMetalViewTopView = 32813,

        /// <summary>
        /// This member lacks the SheetMetal prefix its neighbours carry; callers must use the name
        /// as declared, and its value 45077 matches WeldmentViewTrimetricView.
        /// </summary>
        PartViewTrimetricView = 45077,

        SheetMetalViewRotatePositiveY = 32815,

        /// <summary>
        /// The rotate members here use 32814 to 32816 for the positive axes and 32825 to 32827 for
        /// the negative ones; the studio and tubing enums give the negative rotations 32821 to
        /// 32823 instead, so the same command name carries a different number there.
        /// </summary>
        SheetMetalViewRotateNegativeY = 32826,

        SheetMetalViewRotatePositiveX = 32814,

        SheetMetalViewRotateNegativeX = 32825,

        SheetMetalViewRotatePositiveZ = 32816,

        SheetMetalViewRotateNegativeZ = 32827,

        SheetMetalWindowNewWindow = 57648,

        SheetMetalWindowArrange = 40004,

        SheetMetalHelpHelp = 57669,

        SheetMetalHelpSolidEdgeHelp = 57666,

        SheetMetalHelpSolidEdgeWelcome = 40017,

        SheetMetalHelpWhatsNew = 40253,

        SheetMetalHelpHelpforAutoCADUsers = 40250,

        SheetMetalHelpTutorials = 40218,

        SheetMetalHelpProgrammingwithSolidEdge = 40232,

        SheetMetalHelpTipoftheDay = 25062,

        SheetMetalHelpSolidEdgeontheWeb = 40500,

        SheetMetalHelpAboutSolidEdge = 25065,

        /// <summary>
        /// Most sheet-metal feature commands fall in 57700 to 57734; Hole, Cutout, NormalCutout and
        /// Flatten take 45000-range values and SaveAsFlat takes 33091, which is also
        /// TubingAssemblyToolsActivate.
        /// </summary>
        SheetMetalSheetMetalFeaturesTab = 57700,

        SheetMetalSheetMetalFeaturesFlange = 57701,

        SheetMetalSheetMetalFeaturesContourFlange = 57702,

        SheetMetalSheetMetalFeaturesHole = 45003,

        SheetMetalSheetMetalFeaturesCutout = 45001,

        SheetMetalSheetMetalFeaturesNormalCutout = 45048,

        SheetMetalSheetMetalFeaturesBreakCorner = 57710,

        SheetMetalSheetMetalFeaturesUnbend = 57724,

        SheetMetalSheetMetalFeaturesRebend = 57725,

        SheetMetalSheetMetalFeaturesBend = 57729,

        SheetMetalSheetMetalFeaturesJog = 57731,

        SheetMetalSheetMetalFeaturesLouver = 57730,

        SheetMetalSheetMetalFeaturesDimple = 57706,

        SheetMetalSheetMetalFeaturesCloseCorner = 57711,

        SheetMetalSheetMetalFeaturesLoftedFlange = 57708,

        SheetMetalSheetMetalFeaturesDrawnCutout = 57703,

        SheetMetalSheetMetalFeaturesBead = 57734,

        SheetMetalSheetMetalFeaturesSaveAsFlat = 33091,

        SheetMetalSheetMetalFeaturesFlatten = 45063,

        SheetMetalPatternPattern = 45010,

        SheetMetalPatternMirrorCopyFeature = 40243,

        /// <summary>
        /// 45050 is held by both this member and SheetMetalConstructionMirrorCopyGeometry: the two
        /// compare equal, Enum.GetName and ToString may return either name for 45050, and a switch
        /// cannot list both as cases because duplicate case values do not compile.
        /// </summary>
        SheetMetalPatternMirrorCopyPart = 45050,

        SheetMetalReferencePlaneCoincidentPlane = 58111,

        SheetMetalReferencePlaneParallelPlane = 45013,

        SheetMetalReferencePlaneAngledPlane = 45014,

        SheetMetalReferencePlanePerpendicularPlane = 45015,

        SheetMetalReferencePlanePlaneNormaltoCurve = 45020,

        SheetMetalReferencePlaneShowAllReferencePlanes = 40228,

        SheetMetalReferencePlaneHideAllReferencePlanes = 40229,

        SheetMetalReferencePlaneShowAllReferenceAxes = 40224,

        SheetMetalReferencePlaneHideAllReferenceAxes = 40225,

        SheetMetalReferencePlaneCoordinateSystem = 25061,

        SheetMetalReferencePlanePlaneby3Points = 45058,

        SheetMetalReferencePlaneCoincidentPlanebyAxis = 45012,

        SheetMetalSwitchEnvironmentsSwitchtofromPart = 45024,

        SheetMetalSketchSketch = 45026,

        SheetMetalSketchShowAllSketches = 40251,

        SheetMetalSketchHideAllSketches = 40252,

        SheetMetalConstructionExtrudedSurface = 45036,

        SheetMetalConstructionRevolvedSurface = 45037,

        SheetMetalConstructionSweptSurface = 45041,

        SheetMetalConstructionLoftedSurface = 45042,

        SheetMetalConstructionOffsetSurface = 45038,

        SheetMetalConstructionStitchSurface = 45055,

        SheetMetalConstructionIntersectionCurve = 45035,

        SheetMetalConstructionIntersectionPoint = 45043,

        SheetMetalConstructionProjectCurve = 45044,

        SheetMetalConstructionKeypointCurve = 45070,

        SheetMetalConstructionContourCurve = 45049,

        SheetMetalConstructionShowAllSurfaces = 40257,

        SheetMetalConstructionHideAllSurfaces = 40259,

        SheetMetalConstructionShowAllCurves = 40258,

        SheetMetalConstructionHideAllCurves = 40260,

        SheetMetalConstructionPartCopy = 40254,

        SheetMetalConstructionBooleanFeature = 45052,

        /// <summary>
        /// CurvebyTable and SheetMetalConstructionMidSurface both hold 45067, with the same effects
        /// as the 45050 pair: they compare equal, either name can come back from ToString, and they
        /// cannot be separate switch cases.
        /// </summary>
        SheetMetalConstructionCurvebyTable = 45067,

        SheetMetalConstructionDropParents = 40547,

        SheetMetalConstructionMakeBaseFeature = 40549,

        SheetMetalConstructionBoundedSurface = 45074,

        SheetMetalConstructionExtendSurface = 45072,

        SheetMetalConstructionTrimSurface = 45073,

        SheetMetalConstructionDerivedCurve = 45075,

        SheetMetalConstructionCopySurface = 45076,

        SheetMetalConstructionSplitCurve = 40301,

        SheetMetalConstructionShowNonStitchedEdges = 40302,

        SheetMetalSimplifyFeaturesDeleteFaces = 58010,

        SheetMetalModelDesign = 45064,

        /// <summary>
        /// The three Model members are declared as 45064, 45066, 45065, out of numeric order, which
        /// is harmless because each value is explicit.
        /// </summary>
        SheetMetalModelFlatPattern = 45066,

        SheetMetalModelSimplify = 45065,

        SheetMetalConstructionInterPartCopy = 40267,

        SheetMetalConstructionMirrorCopyGeometry = 45050,

        SheetMetalConstructionMidSurface = 45067,

        SheetMetalRipEdge = 45177,

        SheetMetalConvToSM = 45178,

        /// <summary>
        /// 10855 and 10856 are the only values in this enum below its other members' span of 25030
        /// to 58111.
        /// </summary>
        SheetMetalConstructionUnitedBody = 10855,

        SheetMetalConstructionRecoveredBody = 10856,
    }

    /// <summary>
    /// Holds a subset of the sheet-metal commands under a Simplify prefix, with print as the only
    /// file command. Shared names such as SimplifyEditCut and SheetMetalEditCut keep the same
    /// number, 57635, but SimplifySimplifyFeaturesDeleteFace is 65054 where
    /// SheetMetalSimplifyFeaturesDeleteFaces is 58010.
    /// </summary>
    public enum SimplifyCommandConstants
    {

        SimplifyFilePrint = 57607,

        SimplifyEditCut = 57635,

        SimplifyEditCopy = 57634,

        SimplifyEditPaste = 57637,

        SimplifyEditUndo = 57643,

        SimplifyEditRedo = 57644,

        SimplifyEditDelete = 40212,

        SimplifyFormatFormatView = 40215,

        SimplifyFormatStyle = 25030,

        SimplifyToolsSelectTool = 45000,

        SimplifyToolsUpdateRelationships = 40235,

        SimplifyToolsToDoList = 25055,

        SimplifyToolsEdgeBar = 32899,

        SimplifyToolsConstructionDisplay = 45040,

        SimplifyToolsAutomaticUpdate = 40238,

        SimplifyToolsUpdateAllLinks = 40236,

        SimplifyToolsMeasureDistance = 25070,

        SimplifyToolsMeasureMinimumDistance = 40276,

        SimplifyToolsMeasureAngle = 25071,

        SimplifyToolsInquireElement = 25072,

        SimplifyToolsVariables = 25036,

        SimplifyToolsMacro = 25040,

        SimplifyToolsCustomize = 40010,

        SimplifyToolsOptions = 25042,

        SimplifyToolsAddInManager = 40016,

        SimplifyViewZoomArea = 25049,

        SimplifyViewZoom = 32820,

        SimplifyViewFit = 32821,

        SimplifyViewPan = 32818,

        SimplifyViewNamedViews = 25053,

        SimplifyViewPerspective = 32823,

        SimplifyViewShade = 32824,

        SimplifyViewToolbars = 40009,

        SimplifyViewRefreshWindow = 32876,

        SimplifyViewRotate = 45027,

        SimplifyViewSpinAbout = 45028,

        SimplifyViewCommonViews = 45029,

        SimplifyViewLookatFace = 45030,

        SimplifyViewAlignEdge = 45031,

        SimplifyViewPreviousView = 25046,

        SimplifyViewBottomView = 33110,

        SimplifyViewFrontView = 32811,

        SimplifyViewISOView = 32810,

        SimplifyViewLeftView = 33109,

        SimplifyViewRightView = 32812,

        SimplifyViewTopView = 32813,

        SimplifyViewRotatePositiveY = 32815,

        SimplifyViewRotateNegativeY = 32826,

        SimplifyViewRotatePositiveX = 32814,

        SimplifyViewRotateNegativeX = 32825,

        SimplifyViewRotatePositiveZ = 32816,

        SimplifyViewRotateNegativeZ = 32827,

        SimplifyWindowNewWindow = 57648,

        SimplifyWindowArrange = 40004,

        SimplifyHelpHelp = 57669,

        SimplifyHelpSolidEdgeHelp = 57666,

        SimplifyHelpSolidEdgeWelcome = 40017,

        SimplifyHelpWhatsNew = 40253,

        SimplifyHelpHelpforAutoCADUsers = 40250,

        SimplifyHelpTutorials = 40218,

        SimplifyHelpProgrammingwithSolidEdge = 40232,

        SimplifyHelpTipoftheDay = 25062,

        SimplifyHelpSolidEdgeontheWeb = 40500,

        SimplifyHelpAboutSolidEdge = 25065,

        SimplifySimplifyFeaturesProtrusion = 45002,

        SimplifySimplifyFeaturesRevolvedProtrusion = 45018,

        SimplifySimplifyFeaturesCutout = 45001,

        SimplifySimplifyFeaturesRevolvedCutout = 45017,

        SimplifySimplifyFeaturesDeleteFace = 65054,

        /// <summary>
        /// 65059 also names TubingAssemblyToolsToDoList, an unrelated command in another enum.
        /// </summary>
        SimplifySimplifyFeaturesDeleteRegion = 65059,

        SimplifyReferencePlaneCoincidentPlane = 58111,

        SimplifyReferencePlaneCoincidentPlanebyAxis = 45012,

        SimplifyReferencePlaneParallelPlane = 45013,

        SimplifyReferencePlaneAngledPlane = 45014,

        SimplifyReferencePlanePerpendicularPlane = 45015,

        SimplifyReferencePlanePlaneNormaltoCurve = 45020,

        SimplifyReferencePlaneShowAllReferencePlanes = 40228,

        SimplifyReferencePlaneHideAllReferencePlanes = 40229,

        SimplifyReferencePlaneShowAllReferenceAxes = 40224,

        SimplifyReferencePlaneHideAllReferenceAxes = 40225,

        SimplifyReferencePlaneCoordinateSystem = 25061,

        SimplifyReferencePlanePlaneby3Points = 45058,
    }

    /// <summary>
    /// Collects se-prefixed entries that are not tied to one environment enum; most reuse numbers
    /// found elsewhere, for example seRefreshViewCommand at 32876 equals the ViewRefreshWindow
    /// member of every environment enum in this file, and sePartInsertPartCommand at 40254 equals
    /// SheetMetalConstructionPartCopy.
    /// </summary>
    public enum SolidEdgeCommandConstants
    {

        seAssemblyPlacePartCommand = 32791,

        /// <summary>
        /// These four members all hold 45000, so they are aliases: seSheetMetalSelectCommand ==
        /// seDraftSelectCommand is true, and ToString on any of them may print any of the four
        /// names, so code that logs or parses these names cannot rely on which one appears.
        /// </summary>
        sePartSelectCommand = 45000,

        sePartInsertPartCommand = 40254,

        seSheetMetalSelectCommand = 45000,

        seAssemblySelectCommand = 45000,

        seDraftSelectCommand = 45000,

        /// <summary>
        /// 10452, the 11129 below and the 32791 above appear in no other enum here, so these three
        /// have no environment-specific twin.
        /// </summary>
        seConvertCommand = 10452,

        seRefreshViewCommand = 32876,

        seSurfaceVisualCommand = 11129,
    }

    /// <summary>
    /// Uses different numbers for several view commands than the sheet-metal enum: Fit 33022, Pan
    /// 33003, ZoomArea 33049, Perspective 32828 and Shade 32825, against 32821, 32818, 25049, 32823
    /// and 32824 there. The tubing enum repeats the studio numbers, so code mapping view commands
    /// between environments has to go by name, not by value.
    /// </summary>
    public enum StudioCommandConstants
    {

        /// <summary>
        /// Print is 33064 here and in the tubing enum, but 57607 in the sheet-metal, simplify and
        /// weldment enums.
        /// </summary>
        StudioFilePrint = 33064,

        StudioFileSaveAsImage = 58000,

        StudioFileSaveAsMovie = 40262,

        StudioAssemblyToolsSelect = 45000,

        StudioAssemblyToolsEdgeBar = 32899,

        StudioAssemblyToolsTimelineandPlayback = 33097,

        StudioAssemblyToolsAllPartsSameColor = 33065,

        /// <summary>
        /// 32826 is also the RotateNegativeY member of the sheet-metal, simplify and weldment
        /// enums, so a raw 32826 is ambiguous until its environment is known.
        /// </summary>
        StudioAssemblyToolsDisplayConfigurations = 32826,

        StudioAssemblyToolsAddInManager = 40016,

        StudioAssemblyToolsMacro = 25040,

        StudioAssemblyToolsCustomize = 40010,

        StudioAssemblyToolsOptions = 25042,

        StudioAssemblyToolsCutawayView = 33101,

        StudioViewNamedViews = 25053,

        StudioViewZoomArea = 33049,

        StudioViewZoom = 32820,

        StudioViewFit = 33022,

        StudioViewPan = 33003,

        StudioViewPerspective = 32828,

        StudioViewShade = 32825,

        StudioViewToolbars = 40009,

        StudioViewRefreshWindow = 32876,

        StudioViewRotate = 45027,

        StudioViewSpinAbout = 45028,

        StudioViewCommonViews = 45029,

        StudioViewLookatFace = 45030,

        StudioViewAlignEdge = 45031,

        StudioViewPreviousView = 25046,

        StudioViewHidePreviousLevel = 33061,

        StudioViewBottomView = 33110,

        StudioViewFrontView = 32811,

        StudioViewISOView = 32810,

        StudioViewLeftView = 33109,

        StudioViewRightView = 32812,

        StudioViewTopView = 32813,

        StudioViewRotatePositiveY = 32815,

        StudioViewRotateNegativeY = 32822,

        StudioViewRotatePositiveX = 32814,

        StudioViewRotateNegativeX = 32821,

        StudioViewRotatePositiveZ = 32816,

        StudioViewRotateNegativeZ = 32823,

        /// <summary>
        /// ZoomIn and ZoomOut, 33077 and 33078, exist only in this enum and the tubing enum.
        /// </summary>
        StudioViewZoomIn = 33077,

        StudioViewZoomOut = 33078,

        StudioFormatRenderSetup = 40275,

        StudioFormatRenderScene = 40265,

        StudioFormatRenderArea = 40264,

        StudioFormatView = 33056,

        StudioFormatFaces = 33057,

        StudioFormatStyles = 33058,

        StudioWindowNewWindow = 57648,

        StudioWindowArrange = 40004,

        StudioHelpHelp = 57669,

        StudioHelpSolidEdgeHelp = 57666,

        StudioHelpSolidEdgeWelcome = 40017,

        StudioHelpWhatsNew = 40253,

        StudioHelpHelpforAutoCADUsers = 40250,

        StudioHelpTutorials = 40218,

        StudioHelpProgrammingwithSolidEdge = 40232,

        StudioHelpTipoftheDay = 25062,

        StudioHelpSolidEdgeontheWeb = 40500,

        StudioHelpAboutSolidEdge = 25065,

        /// <summary>
        /// 40273 is QueryProperties in the sheet-metal and weldment enums, so the number means the
        /// flight path wizard only when read as a studio constant.
        /// </summary>
        StudioAnimateFlightPathWizard = 40273,

        StudioAnimateAddFrames = 33098,

        StudioAnimateRemoveFrames = 33099,
    }

    /// <summary>
    /// Pairs file and assembly-tool commands with the studio view numbering and adds the XpresRoute
    /// path commands, most of which sit in 65074 to 65092.
    /// </summary>
    public enum TubingCommandConstants
    {

        /// <summary>
        /// There is no FileNew or FileOpen member here; Save and Close keep 57603 and 57602, the
        /// same as in the sheet-metal and weldment enums.
        /// </summary>
        TubingFileSave = 57603,

        TubingFileClose = 57602,

        TubingFilePrint = 33064,

        TubingFileSendMail = 40002,

        TubingFileAddEditRoutingSlip = 40003,

        TubingFileSaveAs = 57604,

        TubingFileSaveAll = 40008,

        TubingFileSaveAsImage = 58000,

        TubingFileFileProperties = 40001,

        TubingFileExit = 57665,

        TubingAssemblyToolsSelect = 45000,

        TubingAssemblyToolsEdgeBar = 32899,

        TubingAssemblyToolsDisplayConfigurations = 32826,

        /// <summary>
        /// The to-do list is 65059 here but 25055 in the sheet-metal, simplify and weldment enums.
        /// </summary>
        TubingAssemblyToolsToDoList = 65059,

        TubingAssemblyToolsShow = 33093,

        TubingAssemblyToolsHide = 33094,

        TubingAssemblyToolsShowOnly = 33085,

        TubingAssemblyToolsShowAll = 33071,

        TubingAssemblyToolsHideAll = 33072,

        TubingAssemblyToolsActivate = 33091,

        TubingAssemblyToolsInactivate = 33092,

        TubingAssemblyToolsUnloadHiddenParts = 33086,

        TubingAssemblyToolsCutawayView = 33101,

        TubingAssemblyToolsUpdateRelationships = 33067,

        TubingAssemblyToolsAutomaticUpdate = 33066,

        TubingAssemblyToolsUpdateAllLinks = 33068,

        TubingAssemblyToolsCheckInterference = 25039,

        TubingAssemblyToolsAllPartsSameColor = 33065,

        TubingAssemblyToolsReports = 25043,

        TubingAssemblyToolsMeasureDistance = 25070,

        TubingAssemblyToolsMeasureMinimumDistance = 40276,

        TubingAssemblyToolsMeasureAngle = 25071,

        TubingAssemblyToolsInquireElement = 25072,

        TubingAssemblyToolsPhysicalProperties = 25038,

        TubingAssemblyToolsVariables = 25036,

        TubingAssemblyToolsMacro = 25040,

        TubingAssemblyToolsCustomize = 40010,

        TubingAssemblyToolsOptions = 25042,

        TubingAssemblyToolsHideAllReferencePlanes = 40018,

        TubingAssemblyToolsAddInManager = 40016,

        TubingAssemblyToolsSketch = 33054,

        TubingViewNamedViews = 25053,

        TubingViewZoomArea = 33049,

        TubingViewZoom = 32820,

        TubingViewFit = 33022,

        TubingViewPan = 33003,

        TubingViewPerspective = 32828,

        TubingViewShade = 32825,

        TubingViewToolbars = 40009,

        TubingViewRefreshWindow = 32876,

        TubingViewRotate = 45027,

        TubingViewSpinAbout = 45028,

        TubingViewCommonViews = 45029,

        TubingViewLookatFace = 45030,

        TubingViewAlignEdge = 45031,

        TubingViewPreviousView = 25046,

        TubingViewHidePreviousLevel = 33061,

        TubingViewBottomView = 33110,

        TubingViewFrontView = 32811,

        TubingViewISOView = 32810,

        TubingViewLeftView = 33109,

        TubingViewRightView = 32812,

        TubingViewTopView = 32813,

        TubingViewRotatePositiveY = 32815,

        TubingViewRotateNegativeY = 32822,

        TubingViewRotatePositiveX = 32814,

        TubingViewRotateNegativeX = 32821,

        TubingViewRotatePositiveZ = 32816,

        /// <summary>
        /// ZoomIn and ZoomOut are declared between PositiveZ and NegativeZ; only the explicit
        /// values matter, so this placement has no effect.
        /// </summary>
        TubingViewZoomIn = 33077,

        TubingViewZoomOut = 33078,

        TubingViewRotateNegativeZ = 32823,

        TubingFormatView = 33056,

        TubingFormatFaces = 33057,

        TubingFormatStyles = 33058,

        TubingWindowNewWindow = 57648,

        TubingWindowArrange = 40004,

        TubingHelpHelp = 57669,

        TubingHelpSolidEdgeHelp = 57666,

        TubingHelpSolidEdgeWelcome = 40017,

        TubingHelpWhatsNew = 40253,

        TubingHelpHelpforAutoCADUsers = 40250,

        TubingHelpTutorials = 40218,

        TubingHelpProgrammingwithSolidEdge = 40232,

        TubingHelpTipoftheDay = 25062,

        TubingHelpSolidEdgeontheWeb = 40500,

        TubingHelpAboutSolidEdge = 25065,

        TubingXpresRoutePathXpres = 33111,

        TubingXpresRouteLineSegment = 65074,

        TubingXpresRouteArcSegment = 65087,

        TubingXpresRouteMoveSegment = 65084,

        TubingXpresRouteSplitSegment = 65088,

        TubingXpresRouteSmartDimension = 65092,

        TubingXpresRouteAxisDimension = 65076,

        /// <summary>
        /// 65518 is the largest value in the file and still far inside the range of int, the
        /// underlying type of every enum here.
        /// </summary>
        TubingXpresRouteAngle = 65518,

        TubingXpresRouteCoaxial = 65077,

        TubingXpresRouteConnect = 65078,

        TubingXpresRouteParallel = 65079,

        TubingXpresRouteTangent = 65089,

        TubingXpresRouteTube = 65080,

        TubingXpresRouteShowPath = 65081,

        TubingXpresRouteHidePath = 65082,

        TubingXpresRouteBendTable = 33107,

        /// <summary>
        /// 10210 is the only XpresRoute value below 25000.
        /// </summary>
        TubingXpresRouteRelationshipHandles = 10210,

        /// <summary>
        /// 45012 is the member named CoincidentPlanebyAxis in the sheet-metal, simplify and
        /// weldment enums, whose plain CoincidentPlane is 58111; this enum has no member with
        /// 58111.
        /// </summary>
        TubingReferencePlanesCoincidentPlane = 45012,

        TubingReferencePlanesParallelPlane = 45013,

        TubingReferencePlanesAngledPlane = 45014,

        TubingReferencePlanesCoordinateSystem = 25061,
    }

    /// <summary>
    /// Shares most of the sheet-metal enum's file, edit, format, tools, view, help,
    /// reference-plane, sketch and construction show/hide names with the same numbers, and adds
    /// weld features plus the color manager, normal-distance and property-manager tools.
    /// </summary>
    public enum WeldmentCommandConstants
    {

        WeldmentFileNew = 57600,

        WeldmentFileOpen = 57601,

        WeldmentFileSave = 57603,

        WeldmentFileClose = 57602,

        WeldmentFilePrint = 57607,

        WeldmentFileSend = 40002,

        WeldmentFileRoutingSlip = 40003,

        WeldmentFileSaveAs = 57604,

        WeldmentFileSaveAll = 40008,

        WeldmentFileSaveAsImage = 58000,

        WeldmentFileProperties = 40001,

        WeldmentEditCut = 57635,

        WeldmentEditCopy = 57634,

        WeldmentEditPaste = 57637,

        WeldmentEditUndo = 57643,

        WeldmentEditRedo = 57644,

        WeldmentEditDelete = 40212,

        WeldmentEditBinder = 33090,

        WeldmentFormatFormatView = 40215,

        WeldmentFormatPartPainter = 40314,

        WeldmentFormatStyle = 25030,

        WeldmentFormatWireFrame = 58110,

        WeldmentFormatShaded = 58106,

        WeldmentFormatVisibleandHiddenEdges = 58108,

        WeldmentFormatVisibleEdges = 58109,

        WeldmentFormatShadedwithVisibleEdges = 58107,

        WeldmentToolsSelectTool = 45000,

        WeldmentToolsUpdateRelationships = 40235,

        WeldmentToolsToDoList = 25055,

        WeldmentToolsEdgeBar = 32899,

        WeldmentToolsConstruction = 45039,

        WeldmentToolsConstructionDisplay = 45040,

        WeldmentToolsAutomaticUpdate = 40238,

        WeldmentToolsUpdateAllLinks = 40236,

        WeldmentToolsMeasureDistance = 25070,

        WeldmentToolsMeasureMinimumDistance = 40276,

        WeldmentToolsMeasureAngle = 25071,

        WeldmentToolsInquireElement = 25072,

        WeldmentToolsPhysicalProperties = 25038,

        WeldmentToolsVariables = 25036,

        WeldmentToolsAttachProperties = 40271,

        WeldmentToolsPropertyTables = 40272,

        WeldmentToolsQueryProperties = 40273,

        WeldmentToolsShowProperties = 40274,

        WeldmentToolsMacro = 25040,

        WeldmentToolsCustomize = 40010,

        WeldmentToolsOptions = 25042,

        WeldmentToolsAddInManager = 40016,

        WeldmentToolsInterPartManager = 40277,

        WeldmentToolsColorManager = 40313,

        WeldmentToolsMeasureNormalDistance = 32881,

        /// <summary>
        /// 50005 appears in no other enum in this file.
        /// </summary>
        WeldmentToolsPropertyManager = 50005,

        WeldmentViewZoomArea = 25049,

        WeldmentViewZoom = 32820,

        WeldmentViewFit = 32821,

        WeldmentViewPan = 32818,

        WeldmentViewNamedViews = 25053,

        WeldmentViewPerspective = 32823,

        WeldmentViewShade = 32824,

        WeldmentViewToolbars = 40009,

        WeldmentViewRefreshWindow = 32876,

        WeldmentViewRotate = 45027,

        WeldmentViewSpinAbout = 45028,

        WeldmentViewCommonViews = 45029,

        WeldmentViewLookatFace = 45030,

        WeldmentViewAlignEdge = 45031,

        WeldmentViewPreviousView = 25046,

        WeldmentViewSharpen = 58100,

        WeldmentViewClipping = 58105,

        WeldmentViewSetClippingPlanes = 58104,

        WeldmentViewBackView = 45079,

        WeldmentViewBottomView = 33110,

        WeldmentViewDimetricView = 45078,

        WeldmentViewFrontView = 32811,

        WeldmentViewISOView = 32810,

        WeldmentViewLeftView = 33109,

        WeldmentViewRightView = 32812,

        WeldmentViewTopView = 32813,

        WeldmentViewTrimetricView = 45077,

        WeldmentViewRotatePositiveY = 32815,

        WeldmentViewRotateNegativeY = 32826,

        WeldmentViewRotatePositiveX = 32814,

        WeldmentViewRotateNegativeX = 32825,

        WeldmentViewRotatePositiveZ = 32816,

        WeldmentViewRotateNegativeZ = 32827,

        WeldmentWindowNewWindow = 57648,

        WeldmentWindowArrange = 40004,

        WeldmentHelpHelp = 57669,

        WeldmentHelpSolidEdgeHelp = 57666,

        WeldmentHelpSolidEdgeWelcome = 40017,

        WeldmentHelpWhatsNew = 40253,

        WeldmentHelpHelpforAutoCADUsers = 40250,

        WeldmentHelpTutorials = 40218,

        WeldmentHelpProgrammingwithSolidEdge = 40232,

        WeldmentHelpTipoftheDay = 25062,

        WeldmentHelpSolidEdgeontheWeb = 40500,

        WeldmentHelpAboutSolidEdge = 25065,

        WeldmentWeldmentFeaturesFilletWeld = 57655,

        /// <summary>
        /// Cutout is 45060 and Hole 45061 here, while the sheet-metal enum uses 45001 and 45003 for
        /// its cutout and hole, so these weld-feature numbers do not match the sheet-metal ones.
        /// </summary>
        WeldmentWeldmentFeaturesCutout = 45060,

        WeldmentWeldmentFeaturesRevolvedCutout = 45062,

        WeldmentWeldmentFeaturesProtrusion = 45002,

        WeldmentWeldmentFeaturesHole = 45061,

        WeldmentWeldmentFeaturesRevolvedProtrusion = 45018,

        WeldmentWeldmentFeaturesRound = 45008,

        WeldmentWeldmentFeaturesChamfer = 45009,

        WeldmentWeldmentFeaturesSweptProtrusion = 45019,

        WeldmentWeldmentFeaturesLabelWeld = 57658,

        WeldmentWeldmentFeaturesSaveSelectedModel = 57657,

        /// <summary>
        /// 45010 is held by both this member and WeldmentPatternPattern, and 40243 by both
        /// mirror-copy-feature members, so each pair compares equal and ToString may return either
        /// name.
        /// </summary>
        WeldmentWeldmentFeaturesPattern = 45010,

        WeldmentWeldmentFeaturesMirrorCopyFeature = 40243,

        WeldmentWeldmentFeaturesWeldment = 40280,

        WeldmentWeldmentFeaturesStitchWeld = 57660,

        /// <summary>
        /// Shares its value with WeldmentWeldmentFeaturesPattern, so a switch over this enum can
        /// list only one of the two names as a case.
        /// </summary>
        WeldmentPatternPattern = 45010,

        WeldmentPatternMirrorCopyFeature = 40243,

        WeldmentReferencePlaneCoincidentPlane = 58111,

        WeldmentReferencePlaneParallelPlane = 45013,

        WeldmentReferencePlaneAngledPlane = 45014,

        WeldmentReferencePlanePerpendicularPlane = 45015,

        WeldmentReferencePlanePlaneNormaltoCurve = 45020,

        WeldmentReferencePlaneShowAllReferencePlanes = 40228,

        WeldmentReferencePlaneHideAllReferencePlanes = 40229,

        WeldmentReferencePlaneShowAllReferenceAxes = 40224,

        WeldmentReferencePlaneHideAllReferenceAxes = 40225,

        WeldmentReferencePlaneCoordinateSystem = 25061,

        WeldmentReferencePlanePlaneby3Points = 45058,

        WeldmentReferencePlaneCoincidentPlanebyAxis = 45012,

        WeldmentSketchSketch = 45026,

        WeldmentSketchShowAllSketches = 40251,

        WeldmentSketchHideAllSketches = 40252,

        WeldmentConstructionShowAllSurfaces = 40257,

        WeldmentConstructionHideAllSurfaces = 40259,

        WeldmentConstructionShowAllCurves = 40258,

        WeldmentConstructionHideAllCurves = 40260,

        WeldmentConstructionInterPartCopy = 40267,
    }

    /// <summary>
    /// Its two values are distinct bits, so OR-ing them gives 3; with no FlagsAttribute, ToString
    /// on that combination prints 3 rather than both names, and Enum.IsDefined returns false for
    /// it.
    /// </summary>
    public enum seCmdFlag
    {

        /// <summary>
        /// Bit value 1; a combined value such as 3 equals neither member, so it is tested with a
        /// bitwise AND against this member rather than with ==.
        /// </summary>
        seTerminateAfterActivation = 1,

        seNoDeactivate = 2,
    }
}
