// BRIDAVEX.Base: the parts' data stream (SMAPInfo), the CAD client, licensing checks, catalogue
// enums and the GUID guide.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using AlleVia.Common.Streams;

namespace BRIDAVEX.Base
{
   /// <summary>
   /// The data stream of a part, kept in plain XML in the part's .smp data file:
   /// &lt;smap type="PART" partGuid="…" partVersion="1"&gt;&lt;category guid="…" version="1"
   /// branch="…" norm="…" catalog="…" specification="…" navigation="…" dxfcode="…"&gt;
   /// &lt;prop id="1" guid="…" name="…" class="NUMERIC" unitClass="LENGTH" unit="MM"/&gt;
   /// &lt;doc file="…" guid="…" version="1" name="…"&gt;&lt;val prop="1" num="10" str="10"/&gt;&lt;/doc&gt;
   /// &lt;/category&gt;&lt;/smap&gt;
   /// </summary>
   public class SMAPInfo : IDisposable
   {
      public class StreamData { public string guidPart = ""; }
      public class StreamHeader { public int PartVersion; }
      public class StreamSet
      {
         public StreamData SD = new StreamData();
         public StreamHeader SH = new StreamHeader();
      }

      public STREAM_TYPE nStreamType = STREAM_TYPE.NONE;
      public StreamSet ss = new StreamSet();
      public XElement Category;
      public string SourcePath;

      /// <summary>Reads the data of path (a .smp file, or the part whose .smp lies beside it).</summary>
      public void Read(string path, bool readPreview, bool readLinks, bool lockFile)
      {
         string file = string.Equals(FileServer.GetExtensionName(path), "smp", StringComparison.OrdinalIgnoreCase) ? path : FileServer.GetDataPath(path);
         if (!FileServer.FileExists(file)) throw new FileNotFoundException("No part data for " + path, file);
         XElement r = XDocument.Load(file.Replace('\\', Path.DirectorySeparatorChar)).Root;
         SourcePath = path;
         nStreamType = (STREAM_TYPE)Enum.Parse(typeof(STREAM_TYPE), (string)r.Attribute("type") ?? "NONE", true);
         ss.SD.guidPart = (string)r.Attribute("partGuid") ?? "";
         ss.SH.PartVersion = (int?)r.Attribute("partVersion") ?? 0;
         Category = r.Element("category");
      }

      public void Dispose() { Category = null; }
   }

   public class ProductInfo
   {
      public string Name;
      public string Version;
   }
}

namespace BRIDAVEX.GUIDS
{
   using BRIDAVEX.Base;

   /// <summary>GUID helpers, called as BRIDAVEX.GUIDS members (a VB module).</summary>
   [Microsoft.VisualBasic.CompilerServices.StandardModule]
   public static class GuidFunctions
   {
      /// <summary>Accepts the GUID with or without braces; an empty or bad text gives Guid.Empty.</summary>
      public static Guid GuidFromString(string s)
      {
         Guid g;
         return Guid.TryParse((s ?? "").Trim(), out g) ? g : Guid.Empty;
      }
   }

   /// <summary>Gives a part without a GUID a new one.</summary>
   public class DataGuide
   {
      public static DataGuide dg = new DataGuide();

      public void AssignGUIDs(SMAPInfo info, LogMan log, bool save)
      {
         if (info == null) return;
         if (string.IsNullOrEmpty(info.ss.SD.guidPart))
         {
            info.ss.SD.guidPart = Guid.NewGuid().ToString("B");
            if (log != null) log.Log("GUID assigned: " + info.SourcePath, false);
         }
      }
   }
}

namespace BRIDAVEX.Base.Cad
{
   using BRIDAVEX.Base;

   /// <summary>
   /// Drives the CAD host through late binding: CAD_Create_Object creates the host application
   /// object by its ProgID (machine setting CADProgID). On this machine the host is the stand-in
   /// of stubs/SolidEdgeHost, whose assembly is loaded from the program folder first so that
   /// CreateObject finds its class.
   /// </summary>
   public class CADClient
   {
      public object App;

      public static string ProgID { get { return RegServer.GetMachineTopSetting("CADProgID", "SolidEdge.Application"); } }

      public void CAD_Create_Object(bool visible)
      {
         if (App != null) return;
         try { System.Reflection.Assembly.Load("SolidEdgeHost"); }
         catch (Exception) { }
         App = Microsoft.VisualBasic.Interaction.CreateObject(ProgID);
         try { Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(App, null, "Visible", new object[] { visible }, null, null); }
         catch (Exception) { }
      }

      public void Quit()
      {
         if (App == null) return;
         try { Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateCall(App, null, "Quit", new object[0], null, null, null, true); }
         catch (Exception) { }
         App = null;
      }

      /// <summary>CAD file extensions the host opens (machine setting CADExtensions, space separated).</summary>
      public string[] Extensions { get { return RegServer.GetMachineTopSetting("CADExtensions", "par psm asm dft").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries); } }

      public bool IsExtensionSupported(string ext)
      {
         foreach (string e in Extensions) if (string.Equals(e, ext, StringComparison.OrdinalIgnoreCase)) return true;
         return false;
      }

      /// <summary>Files that are never imported: backups and the data files themselves.</summary>
      public bool IsExtNotToImport(string ext)
      {
         foreach (string e in new[] { "bak", "tmp", "log" }) if (string.Equals(e, ext, StringComparison.OrdinalIgnoreCase)) return true;
         return false;
      }

      /// <summary>The file name of the link template, which is never registered.</summary>
      public string LNKTemplate { get { return "LNK_Template.smp"; } }

      /// <summary>Reads the links a document's file lists in its data (&lt;link file="…" inter="0|1"/&gt;).</summary>
      public void rvmGetMainLinks(object doc) { Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateCall(doc, null, "File_ReadMainLinks", new object[0], null, null, null, true); }
   }

   public static class CadServer
   {
      public static CADClient CADMan = new CADClient();
   }
}

namespace BRIDAVEX.Base.Licensing
{
   using BRIDAVEX.Base;

   public enum LIC_PRODUCTS
   {
      NONE = 0,
      SMAP3D,
      PF_ADVANCED,
      PF_ADMIN,
      PF_CANG,
      PF_CANG_ADMIN,
      ORG_ADMIN,
      PART_FACTORY_ADVANCED,
      PART_KEEPER,
      ADMINTOOLS,
      ADMINTOOLS_VIEWU,
      PIPING,
      PLOTTING,
      ASSETS,
      ASSETS_ADMIN,
      QP_QUOTATIONPROJECT,
      SMARTWORK,
      SUPERVISOR,
      MODULDESIGNER,
      LAYOUTEDITOR,
      FACTORY_ARCHITECT,
      MODULAR_ASSEMBLY_ADVANCED,
      STD_PARTS_CATALOGUES
   }

   public static class AppStarter
   {
      /// <summary>The lowest CAD host major version the programs work with.</summary>
      public const int MIN_CAD_VERSION = 18;

      /// <summary>True when the CAD host version (machine setting CADVersion) is high enough.</summary>
      public static bool CheckCADVersion(bool showMessage)
      {
         int v;
         string s = RegServer.GetMachineTopSetting("CADVersion", MIN_CAD_VERSION.ToString());
         bool ok = int.TryParse(s.Split('.')[0], out v) && v >= MIN_CAD_VERSION;
         if (!ok && showMessage) Console.Error.WriteLine("CAD version " + s + " is not supported.");
         return ok;
      }

      /// <summary>Takes a seat of the application's licence; False when the licence client refuses it.</summary>
      public static bool StartCheck(LicenseClient lic, bool showMessage, bool checkOut, string appName)
      {
         if (lic == null) return false;
         bool ok = lic.CheckOut(appName);
         if (!ok && showMessage) Console.Error.WriteLine(appName + ": no licence.");
         return ok;
      }
   }
}

namespace BRIDAVEX.Base.Catalog
{
   /// <summary>The norms of the standard-parts catalogues (categories.id_norm).</summary>
   public enum ID_NORMS
   {
      ISO = 1,
      DIN = 2,
      EN = 3,
      ANSI = 4,
      JIS = 5,
      GOST = 6,
      UNI = 7,
      CSN = 8,
      BS = 9,
      NF = 10,
      GB = 11,
      SN = 12
   }
}

namespace BRIDAVEX.Base.PipingMachineryAppCatalog
{
   /// <summary>The two catalogues the Quick DB Loader builds.</summary>
   public enum CATALOGUES
   {
      MACHINERY = 1,
      PIPING = 2
   }
}
