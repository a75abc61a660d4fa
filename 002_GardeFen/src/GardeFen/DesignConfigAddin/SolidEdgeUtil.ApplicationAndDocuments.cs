/*
 * Static helpers over the Solid Edge COM API for a design-configuration add-in. They cover
 * assembly measurements, a PNG thumbnail returned as a data URI, view and application-state
 * switches, document and occurrence type checks and casts, version detection, idle waiting,
 * Quick-Sheet template lookup, global parameters and late-bound property reads. Bill-of-materials
 * reading starts in ReadBOM and recurses through TraverseBOM for occurrences and TraverseSubBOM
 * for sub-occurrences, building a BomItem tree. OccSanityCheck skips entries whose name cannot be
 * read, and options._CurrLevel tracks the current depth. The only mutable shared state in the file
 * is the cached major version.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SolidEdge.Framework.Interop;
using SolidEdge.Constants;
using SolidEdge.Assembly.Interop;
using SolidEdge.Part.Interop;
using SolidEdge.Draft.Interop;
using SolidEdge.FrameworkSupport.Interop;
using System.Runtime.InteropServices;
using System.IO;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using System.Windows;
using GardeFen.VisualBasic.Utility;
using Application = SolidEdge.Framework.Interop.Application;

namespace GardeFen.DesignConfigAddin
{
	public partial class SolidEdgeUtil
	{
		/// <summary>
		/// Static and read-only, so a single array is shared by every caller; the entries are
		/// compared as plain strings.
		/// </summary>
		private static readonly string[] _varsToSkip = new [] {
			"PrincipalZAxisZ",
			"PrincipalZAxisY",
			"PrincipalZAxisX",
			"PrincipalYAxisZ",
			"PrincipalYAxisY",
			"PrincipalYAxisX",
			"PrincipalXAxisZ",
			"PrincipalXAxisY",
			"PrincipalXAxisX",
			"Iyz",
			"Ixz",
			"Ixy",
			"Izz",
			"Iyy",
			"Ixx",
			"CoVZ",
			"CoVY",
			"CoVX",
			"CoMZ",
			"CoMY",
			"CoMX",
			"PhysicalProperties_Accuracy",
			"I1",
			"I2",
			"I3",
			"K1",
			"K2",
			"K3"
		};

		public partial class SolidEdgeContext
		{
			/// <summary>
			/// Public mutable fields, so any holder of the context can swap the application,
			/// assembly, occurrence or base path after construction.
			/// </summary>
			public Application seApp;
			public AssemblyDocument asmDoc;
			public Occurrence asmOcc;
			public string MasterBasePath;
			/// <summary>
			/// The lock callback is kept private and is only assigned by the constructor.
			/// </summary>
			Action<bool> _lockAction;

			public SolidEdgeContext(Application mainApp, AssemblyDocument mainAsm, Occurrence mainOcc, string basePath,
			                        Action<bool> lockAction)
			{
				seApp = mainApp;
				asmDoc = mainAsm;
				asmOcc = mainOcc;
				MasterBasePath = basePath;
				_lockAction = lockAction;
			}
		}
		
		/// <summary>
		/// Returns true and the minimum distance between the two objects, or false with length 0 if
		/// the COM call throws; the error is only logged.
		/// </summary>
		public static bool MeasureDistance(SolidEdgeContext context,
			object obj1, object obj2, out double length )
		{
			length = 0;
			try
			{
				// Three-element double arrays receive the two closest points; the API fills them
				// by reference, so they must be preallocated with the right size.
				Array pos1 = Array.CreateInstance(typeof(double), 3);
				Array pos2 = Array.CreateInstance(typeof(double), 3);
				context.asmDoc.MeasureDistance(obj1, obj2,
				                               MeasureDistanceTypeConstants.MeasureDistanceTypeConstants_MinimumDistance,
				                               out length, out _, out _, out _,
				                               ref pos1, ref pos2
				                              );
				return true;
			}
			catch (Exception ex)
			{
				SystemUtil.Debug(ex.Message);
			}
			return false;
		}
		
		/// <summary>
		/// The third object is passed as the last argument of the API's MeasureAngle; on any
		/// exception the method logs it and returns false with angle 0.
		/// </summary>
		public static bool MeasureAngle(SolidEdgeContext context,
			object obj1, object obj2, object obj3, out double angle )
		{
			angle = 0;
			try
			{
				Array pos1 = Array.CreateInstance(typeof(double), 3);
				Array pos2 = Array.CreateInstance(typeof(double), 3);
				context.asmDoc.MeasureAngle(obj1, obj2, out angle, out _, obj3);
				return true;
			}
			catch (Exception ex)
			{
				SystemUtil.Debug(ex.Message);
			}
			return false;
		}

		/// <summary>
		/// The view is oriented, fitted and redrawn, and reference planes and layouts are hidden
		/// before the preview is created and the first window's view is saved as a 640x320 PNG in
		/// the temp folder. Returns null when there is no window or view, when no file was written,
		/// or on any exception.
		/// </summary>
		public static string GetBase64AssemblyThumbnailImage(Application seApp, AssemblyDocument asmDoc, bool fitToView, bool isoView, bool makeTransparent)
		{
			Window wnd = null;
			string datauri = null;
			try
			{
				if (isoView)
				{
					seApp.StartCommand(SolidEdgeCommandConstants.seCmdViewIsoRight);
				}
				
				if (fitToView)
				{
					seApp.StartCommand(SolidEdgeCommandConstants.seCmdFitView);
				}
				
				seApp.StartCommand(SolidEdgeCommandConstants.seCmdViewRedraw);
				
				// Hides assembly reference planes and layout sketches so they do not appear in the
				// captured image; nothing here turns them back on.
				asmDoc.AsmRefPlanes.Visible = false;
				asmDoc.Layouts.Visible = false;
				foreach (Layout layout in asmDoc.Layouts)
				{
					layout.ShowSketchColors = false;
				}
				
				seApp.ScreenUpdating = true;

				asmDoc.CreatePreview();
				wnd = asmDoc.Windows.Item(1) as Window;
				if (wnd==null || wnd.View==null) return null;
				
				string tempPngPath = Path.Combine(Path.GetTempPath(), "$RD_Preview.png");
				// Deleting any earlier preview first means the File.Exists check after SaveAsImage
				// proves that a new image was written, not that an old one was left over.
				if (File.Exists(tempPngPath))
					File.Delete(tempPngPath);
				
				((SolidEdge.Framework.Interop.View)wnd.View).Update();
				((SolidEdge.Framework.Interop.View)wnd.View).SaveAsImage(tempPngPath, 640, 320, null, null, null, SeImageQualityType.seImageQualityLow, false);
				
				if (!File.Exists(tempPngPath)) return null;
				
				if (makeTransparent)
				{
					Bitmap bmp1;
					// GDI+ keeps a file open while a Bitmap loaded from it exists, so the source
					// bitmap is disposed before the transparent copy is saved over the same path.
					using (Bitmap bmp = new Bitmap(tempPngPath))
					{
						bmp1 = UIUtil.MakeTransparent(bmp, System.Drawing.Color.White, 10);
					}
					using(bmp1)
					{
						bmp1.Save(tempPngPath, System.Drawing.Imaging.ImageFormat.Png);
					}
				}
				
				byte[] imageArray = File.ReadAllBytes(tempPngPath);
				// The prefix includes a space after the comma, so the result reads like
				// "data:image/png;base64, iVBOR...".
				datauri = "data:image/png;base64, " + Convert.ToBase64String(imageArray);
			}
			catch (Exception ex)
			{
				SystemUtil.Debug("GetBase64AssemblyThumbnailImage", ex);
			}
			finally
			{
				// Releases the COM reference to the window whether or not capture succeeded.
				if (wnd != null)
					Marshal.ReleaseComObject(wnd);
			}
			return datauri;
		}
		
		/// <summary>
		/// Same orientation, fit and redraw steps as the thumbnail capture, without hiding anything
		/// or saving an image; errors are logged and swallowed.
		/// </summary>
		public static void FitToView(Application seApp, bool isoView = false)
		{
			try
			{
				if (isoView)
				{
					seApp.StartCommand(SolidEdgeCommandConstants.seCmdViewIsoRight);
				}
				
				seApp.StartCommand(SolidEdgeCommandConstants.seCmdFitView);
				seApp.StartCommand(SolidEdgeCommandConstants.seCmdViewRedraw);
				seApp.ScreenUpdating = true;
			}
			catch (Exception ex)
			{
				SystemUtil.Debug("FitToView", ex);
			}
		}
		
		public static ThemeDisablerClass ThemeDisabled(this Application seApp)
		{
			return new ThemeDisablerClass(seApp);
		}
		
		/// <summary>
		/// Inverse of GetUTypeFromVariableUnitType: Length maps to 1 and Angle to 2, so a round
		/// trip keeps those two, while any other value gives 0, which maps back to Unknown.
		/// </summary>
		public static int GetSolidEdgeUnitType(E_UType UType)
		{
			switch (UType)
			{
				case E_UType.Angle:
					return 2;
				case E_UType.Length:
					return 1;
			}
			return 0;
		}
		
		/// <summary>
		/// Linear, radial and the three diameter kinds count as lengths, and angular and arc-angle
		/// as angles; every other dimension type is Unknown.
		/// </summary>
		public static E_UType GetUTypeFromDimensionUnitType(DimTypeConstants dimType)
		{
			switch (dimType)
			{
				case DimTypeConstants.igDimTypeLinear:
				case DimTypeConstants.igDimTypeRadial:
				case DimTypeConstants.igDimTypeRDiameter:
				case DimTypeConstants.igDimTypeCDiameter:
				case DimTypeConstants.igDimTypeSDiameter:
					return E_UType.Length;
				case DimTypeConstants.igDimTypeAngular:
				case DimTypeConstants.igDimTypeArcAngle:
					return E_UType.Angle;
			}
			return E_UType.Unknown;
		}
		
		public static E_UType GetUTypeFromVariableUnitType(int unitType)
		{
			switch (unitType)
			{
				case 1:
					return E_UType.Length;
				case 2:
					return E_UType.Angle;
			}
			return E_UType.Unknown;
		}
		
		
		/// <summary>
		/// Ordinary and synchronous part and sheet-metal documents all count; null or any other
		/// type gives false.
		/// </summary>
		public static bool IsPartOrPsmDocument(SolidEdgeDocument doc)
		{
			if (doc==null) return false;
			
			switch (doc.Type)
			{
				case DocumentTypeConstants.igPartDocument:
				case DocumentTypeConstants.igSheetMetalDocument:
				case DocumentTypeConstants.igSyncPartDocument:
				case DocumentTypeConstants.igSyncSheetMetalDocument:
					return true;
			}
			return false;
		}
		
		public static bool IsAssemblyDocument(SolidEdgeDocument doc)
		{
			if (doc==null) return false;
			
			switch (doc.Type)
			{
				case DocumentTypeConstants.igAssemblyDocument:
					return true;
			}
			return false;
		}
		
		public static PartDocument AsPartDocument(SolidEdgeDocument doc)
		{
			if (doc==null) return null;
			return doc as PartDocument;
		}
		
		public static SheetMetalDocument AsSheetMetalDocument(SolidEdgeDocument doc)
		{
			if (doc==null) return null;
			return doc as SheetMetalDocument;
		}
		
		/// <summary>
		/// Extension form of the cast: null or a non-assembly document gives null rather than an
		/// exception.
		/// </summary>
		public static AssemblyDocument AsAssemblyDocument(this SolidEdgeDocument doc)
		{
			if (doc==null) return null;
			return doc as AssemblyDocument;
		}
		
		public static AssemblyDocument AsAssemblyDocument(Object doc)
		{
			if (doc==null) return null;
			return doc as AssemblyDocument;
		}
		
		public static WeldmentDocument AsWeldmentDocument(SolidEdgeDocument doc)
		{
			if (doc==null) return null;
			return doc as WeldmentDocument;
		}
		
		public static DraftDocument AsDraftDocument(SolidEdgeDocument doc)
		{
			if (doc==null) return null;
			return doc as DraftDocument;
		}
		
		/// <summary>
		/// Checks type before identity and name, so two documents with equal names but different
		/// types never match; the name comparison is the ordinal, case-sensitive string ==.
		/// </summary>
		public static bool IsSameDocByName(SolidEdgeDocument doc1, SolidEdgeDocument doc2)
		{
			if (doc1==null) return false;
			if (doc2==null) return false;
			if (doc1.Type != doc2.Type) return false;
			if (doc1==doc2) return true;
			return (doc1.Name==doc2.Name);
		}
		
		public static bool IsOccurrence(Object occ)
		{
			if (occ==null) return false;
			return occ is Occurrence;
		}
		
		public static Occurrence AsOccurrence(Object occ)
		{
			if (occ==null) return null;
			return occ as Occurrence;
		}
		
		public static bool IsSubOccurrence(Object occ)
		{
			if (occ==null) return false;
			return occ is SubOccurrence;
		}
		
		public static SubOccurrence AsSubOccurrence(Object occ)
		{
			if (occ==null) return null;
			return occ as SubOccurrence;
		}
		
		public static Model GetFirstModel(SolidEdgeDocument doc)
		{
			if (doc==null) return null;
			
			PartDocument pdoc = AsPartDocument(doc);
			if (pdoc != null) {
				return pdoc.Models.Count > 0 ? pdoc.Models.Item(1) : null;
			}
			SheetMetalDocument psm = AsSheetMetalDocument(doc);
			if (psm != null) {
				return psm.Models.Count > 0 ? psm.Models.Item(1) : null;
			}
			return null;
		}

		/// <summary>
		/// The occurrence wins when both are given; when neither is given the result is an empty
		/// string.
		/// </summary>
		public static string GetFilenameFromOcc(Occurrence occ, SubOccurrence subocc)
		{
			if (occ != null) return GetFilenameFromOcc(occ);
			if (subocc != null ) return GetFilenameFromOcc(subocc);
			return string.Empty;
		}
		
		public static string GetFilenameFromOcc(Occurrence occ)
		{
			try {
				return occ.OccurrenceFileName;
			}
			catch
			{
				// fall back to by-document values - do not use display filename, as that may not match in-memory name
				return ((SolidEdgeDocument) occ.OccurrenceDocument).FullName;
			}
		}

		public static string GetFilenameFromOcc(SubOccurrence occ)
		{
			try {
				return occ.SubOccurrenceFileName;
			}
			catch
			{
				// fall back to by-document values - do not use display filename, as that may not match in-memory name
				return ((SolidEdgeDocument) occ.SubOccurrenceDocument).FullName;
			}
		}

		/// <summary>
		/// The index points at the "!" after ".asm", so for "C:\x\a.asm!Model" the result is
		/// "C:\x\a.asm"; the search ignores case and strings without the marker are returned
		/// unchanged.
		/// </summary>
		public static string StripModelFromFilename(string file)
		{
			if (StringsUtil.Contains(file, ".asm!", true))
			{
				// split filaname from model name
				var idx = file.IndexOf(".asm!", StringComparison.CurrentCultureIgnoreCase) + 4;
				return file.Substring(0, idx);
			}

			return file;
		}

		/// <summary>
		/// Cached once for the whole process and shared by every Application instance passed in
		/// later.
		/// </summary>
		static int? _seMajorVerInt = null;

		/// <summary>
		/// Adds 1800 to the major version, so a parsed major of 220 gives 2020; an unknown version
		/// gives -1.
		/// </summary>
		public static int SEYearVersion(this Application seApp)
		{
			int MajorVer = SEMajorVersion(seApp);
			if (MajorVer>0)
			{
				return 1800 + MajorVer;
			}

			return -1;
		}

		/// <summary>
		/// A null application returns -1 without caching, so a later call can still read the
		/// version. Once any read is attempted, the result is cached, including -1 when the string
		/// has no dot or its first segment is not an integer.
		/// </summary>
		public static int SEMajorVersion(Application seApp)
		{
			if (_seMajorVerInt==null)
			{
				if (seApp == null) return -1;
				_seMajorVerInt = -1;
				var ver = seApp.Version;
				if (ver != null && ver.Contains('.')) {
					var part = ver.Split('.')[0];
					if (int.TryParse(part, out int majorVer))
						_seMajorVerInt = majorVer;
				}
			}
			return _seMajorVerInt.Value;
		}
		
		/// <summary>
		/// Touches only ScreenUpdating and has no null check; EnableUpdate also clears
		/// DelayCompute.
		/// </summary>
		public static void DisableUpdate(this Application seApp)
		{
			seApp.ScreenUpdating = false;
		}

		public static void EnableUpdate(this Application seApp)
		{
			if (seApp == null) return;
			seApp.ScreenUpdating = true;
			seApp.DelayCompute = false;
		}
		
		public static bool IsDelayCompute(this Application seApp)
		{
			if (seApp == null) return false;
			return seApp.DelayCompute;
		}
		
		public static void DisableUserInteraction(this Application seApp)
		{
			if (seApp == null) return;
			seApp.Interactive = false;
		}

		public static void EnableUserInteraction(this Application seApp)
		{
			if (seApp == null) return;
			seApp.Interactive = true;
		}

		public static bool IsUserInteractionDisabled(Application seApp)
		{
			if (seApp == null) return false;
			return !seApp.Interactive;
		}

		public static bool IsReadOnly(this AssemblyDocument asmDoc)
		{
			if (asmDoc == null) return false;
			return asmDoc.ReadOnly;
		}

		/// <summary>
		/// Sleeps briefly, asks whether the application is already waiting idle, and forces one
		/// idle pass through DoIdle if it is not.
		/// </summary>
		public static void WaitForIdle(Application seApp)
		{
			if (seApp == null) return;
			Thread.Sleep(100);
			bool wasidle = seApp[(int)SeAppIdleConstants.seAppIdleConstantsWaitingIdle];
			if (!wasidle) seApp.DoIdle();
			Thread.Sleep(10);
		}
		
		/// <summary>
		/// Runs timeoutMSec/100 checks, each sleeping 10 ms and pumping WinForms messages. For
		/// example, 1000 gives 10 checks, about 100 ms of sleep, and any value under 100 performs
		/// no check at all. It returns silently whether or not idle was reached.
		/// </summary>
		public static void WaitForIdleWithTimeout(Application seApp, int timeoutMSec)
		{
			if (seApp == null) return;
			int timeMultiplier = timeoutMSec / 100;
			while (!seApp[(int)SeAppIdleConstants.seAppIdleConstantsWaitingIdle] && timeMultiplier>0)
			{
				timeMultiplier--;
				Thread.Sleep(10);
				System.Windows.Forms.Application.DoEvents();
			}
		}

		/// <summary>
		/// Wraps the main window handle so it can be passed where WinForms expects an IWin32Window.
		/// </summary>
		public static IWin32Window SolidEdgeWindow(Application seApp)
		{
			return new WindowWrapper(new IntPtr(seApp.hWnd));
		}
		
		public static void StartPackAndGo(Application seApp)
		{
			seApp.StartCommand(SolidEdgeCommandConstants.seCmdPackAndGo);
		}
		

		/// <summary>
		/// Resets the depth to 0 for the root item, which is filled from the assembly's own
		/// document, then sets depth 1 for the top-level occurrences. Failures are rethrown wrapped
		/// with the name of the last occurrence read; the occurrences collection is released in all
		/// cases.
		/// </summary>
		public static BomItem ReadBOM(AssemblyDocument asm, BomOptions options)
		{
			BomItem rootItem = null;
			string lastoccname = "";
			Occurrences asmocc = null;
			try {
				rootItem = new BomItem();
				options._CurrLevel = 0;

				// set root item info with document properties
				rootItem.InitByRootDoc((SolidEdgeDocument)asm, options);
				
				asmocc = asm.Occurrences;
				options._CurrLevel++;
				foreach (Occurrence oc in asmocc)
				{
					// lastoccname is updated by reference here, so the error message names the
					// occurrence being processed when something throws.
					if (!OccSanityCheck(oc, ref lastoccname)) continue;
					
					TraverseBOM(rootItem, oc, options);
					Marshal.ReleaseComObject(oc);
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Error processing top assembly occurrence '" + lastoccname + "'", ex);
			}
			finally
			{
				if (asmocc != null)
					Marshal.ReleaseComObject(asmocc);
			}
			return rootItem;
		}
		
		/// <summary>
		/// Builds an item for one occurrence, links it to the parent, and adds it to the parent's
		/// children only if it passes the optional part-name and part-file filters. Traversal
		/// continues below it with this item as parent whether or not it was added. An item whose
		/// InitByOcc returns false ends the branch.
		/// </summary>
		static void TraverseBOM(BomItem parent, Occurrence occ, BomOptions options)
		{
			SubOccurrences subs = null;
			
			string occname = occ.Name;
			string subocc = "";
			try {
				BomItem bits = new BomItem();
				if (!bits.InitByOcc(occ, options)) return;
				bits.ParentItem = parent;
				bits.ParentPartNumber = parent.PartNumber;
				bits.ParentPartRevision = parent.PartRevision;

				if (string.IsNullOrEmpty(options.FilterByPartName) || (VBNetUtility.IsSameStringAutoLike(occname, options.FilterByPartName))) {
					if (string.IsNullOrEmpty(options.FilterByPartFile) ||  (VBNetUtility.IsSameFileName(occ.OccurrenceFileName, options.FilterByPartFile))) {
						parent.Children.Add(bits);
						if (options.ReadPartKeys) {
							// In this method the part key is read only for items that passed both
							// filters.
							bits.PartKey = GetBase64RefKeyFromOccurrence(occ, null);
						}
					}
				}
				
				if (occ.Subassembly) {
					try
					{
						// If reading SubOccurrences throws, the catch walks the subassembly
						// document's own Occurrences with TraverseBOM instead, adjusting the depth
						// around the loop and returning early.
						subs = occ.SubOccurrences;
					}
					catch
					{
						options._CurrLevel++;
						AssemblyDocument adoc = (AssemblyDocument) occ.OccurrenceDocument;
						foreach (Occurrence childOcc in adoc.Occurrences)
						{
							// occname is reused as the name slot, so after this loop the wrapped
							// error message names the last child read rather than this occurrence.
							if (!OccSanityCheck(childOcc, ref occname)) continue;
							
							TraverseBOM(bits, childOcc, options);
							Marshal.ReleaseComObject(childOcc);
						}
						options._CurrLevel--;
						return;
					}
					if (subs != null) {
						options._CurrLevel++;
						foreach (SubOccurrence sub in subs)
						{
							if (!OccSanityCheck(sub, ref subocc)) continue;
							
							TraverseSubBOM(bits, sub, options);
							Marshal.ReleaseComObject(sub);
						}
						options._CurrLevel--;
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Error processing assembly occurrence '" + occname + "'-->'" + subocc + "'", ex);
			}
			finally
			{
				if (subs != null)
					Marshal.ReleaseComObject(subs);
			}
		}
		
		/// <summary>
		/// Same pattern as TraverseBOM for sub-occurrences: init, link to parent, filter, then
		/// recurse. Here the part key is read before filtering, so items that are filtered out
		/// still get one.
		/// </summary>
		static void TraverseSubBOM(BomItem parent, SubOccurrence subOcc, BomOptions options)
		{
			SubOccurrences subs = null;
			
			string subname = subOcc.Name;
			string subint = "";
			try {
				BomItem bits = new BomItem();
				if (!bits.InitBySubOcc(subOcc, options)) return;
				bits.ParentItem = parent;
				bits.ParentPartNumber = parent.PartNumber;
				bits.ParentPartRevision = parent.PartRevision;
				
				if (options.ReadPartKeys) {
					bits.PartKey = GetBase64RefKeyFromOccurrence(null, subOcc);
				}
				
				if (string.IsNullOrEmpty(options.FilterByPartName) || (VBNetUtility.IsSameStringAutoLike(subname, options.FilterByPartName)) ) {
					if (string.IsNullOrEmpty(options.FilterByPartFile) ||  (VBNetUtility.IsSameFileName(subOcc.SubOccurrenceFileName, options.FilterByPartFile))) {
						parent.Children.Add(bits);
					}
				}
				
				if (subOcc.Subassembly) {
					subs = subOcc.SubOccurrences;
					if (subs!=null) {
						options._CurrLevel++;
						foreach (SubOccurrence sub in subs)
						{
							if (!OccSanityCheck(sub, ref subint)) continue;
							
							TraverseSubBOM(bits, sub, options);
						}
						options._CurrLevel--;
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Error processing assembly occurrence '" + subname + "'-->'" + subint + "'", ex);
			}
			finally
			{
				if (subs != null)
					Marshal.ReleaseComObject(subs);
			}
		}
		
		/// <summary>
		/// Reads the name into the caller's variable; a COMException whose message contains
		/// E_UNEXPECTED makes the entry skipped, and any other COMException is rethrown.
		/// </summary>
		static bool OccSanityCheck(Occurrence occ, ref string Name)
		{
			try
			{
				Name = occ.Name;
			}
			catch (COMException cex)
			{
				if (cex.Message.Contains("E_UNEXPECTED"))
				{
					return false;
				}
				throw cex;
			}
			return true;
		}
		
		static bool OccSanityCheck(SubOccurrence occ, ref string Name)
		{
			try
			{
				Name = occ.Name;
			}
			catch (COMException cex)
			{
				if (cex.Message.Contains("E_UNEXPECTED"))
				{
					return false;
				}
				throw cex;
			}
			return true;
		}

		/// <summary>
		/// An existing path is returned as is; otherwise the Quicksheet subfolder of the template
		/// path is searched at top level for a .dft with the same file name. It gives null when
		/// nothing matches, and Directory.EnumerateFiles throws if the folder is missing.
		/// </summary>
		public static string ResolveAsQuickSheetTemplate(Application seApp, string tplFile)
		{
			if (File.Exists(tplFile)) return tplFile;
			
			string tplPath = seApp.Documents.TemplatePath;
			string qsSubdir = Path.Combine(tplPath, "Quicksheet");

			List<string> qslist = Directory.EnumerateFiles(qsSubdir, "*.dft").ToList<string>();
			return qslist.FirstOrDefault(qs => PathUtil.IsSameFileName(qs, tplFile));
		}

		/// <summary>
		/// Searches the active document's folder and all subfolders. It returns null when the
		/// folder exists but nothing matches, and an empty string when there is no active document
		/// or usable folder, so callers must check both.
		/// </summary>
		public static string ResolveAsDocumentScope(Application seApp, string tplFile)
		{
			if (File.Exists(tplFile)) return tplFile;
			
			SolidEdgeDocument doc = (SolidEdgeDocument)seApp.ActiveDocument;
			if (doc!=null) {
				
				string docPath = Path.GetDirectoryName(doc.Path);
				if (!string.IsNullOrEmpty(docPath) && Directory.Exists(docPath)) {
					List<string> qslist = Directory.EnumerateFiles(docPath, "*.dft", SearchOption.AllDirectories).ToList<string>();
					return qslist.FirstOrDefault(qs => PathUtil.IsSameFileName(qs, tplFile));
				}
			}
			return string.Empty;
		}
		
		/// <summary>
		/// Gets the Quick-Sheet templates used in the job
		/// </summary>
		/// <returns>List of QS templates
		/// </returns>
		public static List<string> GetQuickSheetTemplates(Application seApp)
		{
			// Files containing QS in the document folder come first, then every .dft in the
			// Quicksheet subfolder; only file names are returned, and duplicates are not removed.
			List<string> ret = new List<string>();
			string tplPath = seApp.Documents.TemplatePath;
			string qsSubdir = Path.Combine(tplPath,"Quicksheet");
			
			// current active realm paths
			SolidEdgeDocument doc = (SolidEdgeDocument)seApp.ActiveDocument;
			if (doc!=null) {

				string docPath = Path.GetDirectoryName(doc.Path);
				if (!string.IsNullOrEmpty(docPath) && Directory.Exists(docPath)) {
					List<string> qslist = Directory.EnumerateFiles(docPath, "*QS*.dft").ToList<string>();
					ret.AddRange(qslist);
				}
			}
			
			List<string> qslist2 = Directory.EnumerateFiles(qsSubdir, "*.dft").ToList<string>();
			ret.AddRange(qslist2);
			
			return ret.Select(tp => Path.GetFileName(tp)).ToList<string>();
		}
		
		public static string GetGlobalParameter_String(Application seApp, ApplicationGlobalConstants pref)
		{
			Object obj = null;
			// The API fills obj by reference; Convert.ToString gives an empty string if it stays
			// null.
			seApp.GetGlobalParameter(pref, ref obj);
			return Convert.ToString(obj);
		}
		
		public static int GetGlobalParameter_Integer(Application seApp, ApplicationGlobalConstants pref)
		{
			Object obj = null;
			seApp.GetGlobalParameter(pref, ref obj);
			// Convert.ToInt32 turns a null result into 0 and throws if the value cannot be
			// converted.
			return Convert.ToInt32(obj);
		}
		
		public static void SetGlobalParameter_String(Application seApp, ApplicationGlobalConstants pref, string value)
		{
			seApp.SetGlobalParameter(pref, value);
		}
		
		public static void SetGlobalParameter_Integer(Application seApp, ApplicationGlobalConstants pref, int value)
		{
			seApp.SetGlobalParameter(pref, value);
		}
		
		/// <summary>
		/// Reads Value through reflection, which for a COM object goes through IDispatch; a null
		/// value becomes an empty string.
		/// </summary>
		public static string GetPropValue(Property prop)
		{
			return prop.GetType().InvokeMember("Value", System.Reflection.BindingFlags.GetProperty,
                           null, prop, new object[]{})?.ToString() ?? string.Empty;
		}

		public static object GetPropValueObj(Property prop)
		{
			return prop.GetType().InvokeMember("Value", System.Reflection.BindingFlags.GetProperty,
                           null, prop, new object[]{});
		}

		/// <summary>
		/// Any failure, including a missing member or an InvalidCastException when the value is not
		/// a string, returns defvalue instead of throwing.
		/// </summary>
		public static string GetProperty_LateBinding(object obj, string propname, string defvalue)
		{
			if (obj == null) return defvalue;
			try
			{
				return (string)obj.GetType().InvokeMember(propname, System.Reflection.BindingFlags.GetProperty,
	                               null, obj, new object[]{});
			}
			catch
			{
			}
			return defvalue;
		}

		/// <summary>
		/// The unboxing cast needs an exact boxed int; a boxed short or double throws, which is
		/// caught, so defvalue is returned.
		/// </summary>
		public static int GetProperty_LateBinding(object obj, string propname, int defvalue)
		{
			if (obj == null) return defvalue;
			try
			{
				return (int)obj.GetType().InvokeMember(propname, System.Reflection.BindingFlags.GetProperty,
	                               null, obj, new object[]{});
			}
			catch
			{
			}
			return defvalue;
		}

		/// <summary>
		/// Returns the raw value, or null both for a null object and for any failure, so the two
		/// cases cannot be told apart.
		/// </summary>
		public static object GetProperty_LateBinding(object obj, string propname)
		{
			if (obj == null) return null;
			try
			{
				return obj.GetType().InvokeMember(propname, System.Reflection.BindingFlags.GetProperty,
	                               null, obj, new object[]{});
			}
			catch
			{
			}
			return null;
		}
	}
}
