// BRIDAVEX.Base.DB: the product database. SQL Server and LocalDB do not run on this machine, so the
// product database is a SQLite file (Mono.Data.Sqlite): <Settings.DBServer>/xse221_<DBName>.sqlite.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Mono.Data.Sqlite;
using AlleVia.Common.Streams;

namespace BRIDAVEX.Base.DB.Executive
{
   /// <summary>
   /// Every method here that opens a connection returns it to the caller, who owns it and must
   /// dispose it; the other classes in this file wrap each call in a using block.
   /// </summary>
   public static class Access
   {
      public const string DB_PREFIX = "xse221_";

      /// <summary>The LocalDB instance the install database is attached to (machine setting LocalDBInstance).</summary>
      public static string GetLocalDbConnectionVersion()
      {
         return RegServer.GetMachineTopSetting("LocalDBInstance", @"(localdb)\MSSQLLocalDB");
      }

      /// <summary>
      /// Builds the file name of a database from its folder, a name prefix and the name. For
      /// example, server "data", prefix "xse221_" and name "main" give "data" plus the platform
      /// separator plus "xse221_main.sqlite". A null server or prefix counts as "", so a null
      /// server gives the bare file name "xse221_main.sqlite".
      /// </summary>
      public static string DbFilePath(string server, string prefix, string name)
      {
         return Path.Combine(server ?? "", (prefix ?? "") + name + ".sqlite");
      }

      /// <summary>The file of the current product database.</summary>
      public static string ProductDbPath { get { return DbFilePath(Settings.DBServer, DB_PREFIX, Settings.DBName); } }

      /// <summary>
      /// With mustExist true, a missing file is reported as DBCannotConnectException before SQLite
      /// is reached. With mustExist false the path goes straight to SQLite, which ConnectDB relies
      /// on for a file that is not there yet.
      /// </summary>
      public static SqliteConnection OpenFile(string path, bool mustExist)
      {
         if (mustExist && !File.Exists(path)) throw new DBCannotConnectException("Database not found: " + path);
         var cn = new SqliteConnection("Data Source=" + path + ";Version=3;");
         cn.Open();
         return cn;
      }

      /// <summary>An open connection to the product database; it must exist.</summary>
      public static SqliteConnection OpenProductDb() { return OpenFile(ProductDbPath, true); }

      public static SqliteCommand Command(SqliteConnection cn, string sql, params object[] nameValues)
      {
         var cmd = new SqliteCommand(sql, cn);
         // A null value is bound as DBNull.Value, so it reaches SQL as NULL rather than failing in
         // AddWithValue.
         for (int i = 0; i + 1 < nameValues.Length; i += 2)
            cmd.Parameters.AddWithValue((string)nameValues[i], nameValues[i + 1] ?? DBNull.Value);
         return cmd;
      }

      /// <summary>
      /// Fills a detached DataTable, so the rows stay readable after the command and adapter are
      /// disposed, and after the connection is closed.
      /// </summary>
      public static DataTable Query(SqliteConnection cn, string sql, params object[] nameValues)
      {
         var t = new DataTable();
         using (var cmd = Command(cn, sql, nameValues))
         using (var ad = new SqliteDataAdapter(cmd))
            ad.Fill(t);
         return t;
      }
   }

   /// <summary>
   /// The protected constructor means only derived classes can create an instance; its members are
   /// static.
   /// </summary>
   public class LocalDbSupport
   {
      protected LocalDbSupport() { }

      /// <summary>The catalog name of an attached database file: its full path in upper case with
      /// every character other than a letter or digit turned into an underscore.</summary>
      public static string GetNormalizedNameFromPath(string path)
      {
         // Works from the full path, so a relative path gives a different name in each working
         // directory. For example, "/tmp/a.sqlite" becomes "_TMP_A_SQLITE". Letters outside ASCII
         // are kept, upper-cased.
         var sb = new System.Text.StringBuilder();
         foreach (char c in Path.GetFullPath(path).ToUpperInvariant())
            sb.Append(char.IsLetterOrDigit(c) ? c : '_');
         return sb.ToString();
      }

      /// <summary>Makes sure the named local instance is there; the SQLite files need only their folder.</summary>
      public static void CreateNamedInstanceST()
      {
         // Creates the folder if it is missing; an existing folder is left as it is.
         Directory.CreateDirectory(Settings.DBServer);
      }
   }
}

namespace BRIDAVEX.Base
{
   /// <summary>The Executive classes as the loader names them from BRIDAVEX.Base (Executive.LocalDbSupport).</summary>
   public static class Executive
   {
      /// <summary>
      /// With the private constructor nothing can create it, but it still exposes the base's static
      /// members under this name, such as GetNormalizedNameFromPath.
      /// </summary>
      public class LocalDbSupport : DB.Executive.LocalDbSupport
      {
         private LocalDbSupport() { }
      }
   }
}

namespace BRIDAVEX.Base.DB
{
   using BRIDAVEX.Base.DB.Executive;

   /// <summary>The tables of the product database (the columns the loaders and documents use).</summary>
   public static class Schema
   {
      /// <summary>
      /// Every statement uses IF NOT EXISTS, so running them again on an existing file neither
      /// fails nor alters tables that are already there.
      /// </summary>
      public static readonly string[] Tables =
      {
         "CREATE TABLE IF NOT EXISTS dbconfig (version TEXT, deflang INTEGER)",
         "CREATE TABLE IF NOT EXISTS dbconfig_sqlite (key TEXT PRIMARY KEY, value TEXT)",
         "CREATE TABLE IF NOT EXISTS paths (path TEXT, pathtype TEXT, std INTEGER)",
         "CREATE TABLE IF NOT EXISTS alanguage (id_lang INTEGER PRIMARY KEY, name TEXT)",
         "CREATE TABLE IF NOT EXISTS lngcat (id_cat INTEGER, id_lang INTEGER, text TEXT)",
         "CREATE TABLE IF NOT EXISTS lngdoc (id_doc INTEGER, id_lang INTEGER, text TEXT)",
         "CREATE TABLE IF NOT EXISTS lngprop (id_prop INTEGER, id_lang INTEGER, text TEXT)",
         "CREATE TABLE IF NOT EXISTS priority (id_prio INTEGER PRIMARY KEY, name TEXT)",
         "CREATE TABLE IF NOT EXISTS categories (id_cat INTEGER PRIMARY KEY, branch TEXT, specification TEXT, scatalog INTEGER, id_norm INTEGER, aguid TEXT, version INTEGER, navigation TEXT, dxfcode TEXT)",
         "CREATE TABLE IF NOT EXISTS documents (id_doc INTEGER PRIMARY KEY, filepath TEXT, sourcefilepath TEXT, status INTEGER, type INTEGER, revision INTEGER, version INTEGER, id_cat INTEGER, priority INTEGER, ivariant INTEGER, origdoc INTEGER, parentdoc INTEGER, lastrev INTEGER, aguid TEXT, partfile TEXT, linkfn TEXT, filename TEXT)",
         "CREATE TABLE IF NOT EXISTS prop_vals (id_doc INTEGER, id_prop INTEGER, numval REAL, strval TEXT, prop_format INTEGER)",
         "CREATE TABLE IF NOT EXISTS cats_prop (id_cat INTEGER, id_prop INTEGER, aguid TEXT, name TEXT, smaptyp INTEGER, unitclass INTEGER, unit INTEGER, customunit TEXT)",
         "CREATE TABLE IF NOT EXISTS links (id_master INTEGER, id_doc INTEGER, type INTEGER)"
      };

      /// <summary>
      /// Runs the statements in array order on the given open connection, which the caller keeps
      /// and closes.
      /// </summary>
      public static void Create(SqliteConnection cn)
      {
         foreach (string sql in Tables)
            using (var cmd = new SqliteCommand(sql, cn)) cmd.ExecuteNonQuery();
      }
   }

   public static class DBCat
   {
      /// <summary>When False the categories raise no progress events.</summary>
      public static bool RaiseEvents = true;

      /// <summary>
      /// Returns the matching ids in ascending order, and an empty array when no category has the
      /// GUID.
      /// </summary>
      public static int[] GetIDsByGUID(string guid)
      {
         var ids = new List<int>();
         using (var cn = Access.OpenProductDb())
            foreach (DataRow r in Access.Query(cn, "SELECT id_cat FROM categories WHERE aguid = @g ORDER BY id_cat", "@g", guid).Rows)
               ids.Add(Convert.ToInt32(r[0]));
         return ids.ToArray();
      }

      /// <summary>
      /// Returns false and leaves cat untouched when there is no such id; otherwise only the first
      /// row is handed to SetDBData.
      /// </summary>
      public static bool LoadCat(int idCat, I_Category cat)
      {
         using (var cn = Access.OpenProductDb())
         {
            DataTable t = Access.Query(cn, "SELECT * FROM categories WHERE id_cat = @id", "@id", idCat);
            if (t.Rows.Count == 0) return false;
            cat.SetDBData(t.Rows[0]);
            return true;
         }
      }

      /// <summary>
      /// The numeric columns are cast straight to their enums, so a stored number with no enum
      /// member still produces a value of that type.
      /// </summary>
      public static I_SMAPProperty PropFromRow(DataRow r)
      {
         return new SMAPProperty(Convert.ToInt32(r["id_prop"]), Convert.ToString(r["aguid"]), Convert.ToString(r["name"]),
            (PROP_CLASS)Convert.ToInt32(r["smaptyp"]), (UNIT_CLASS)Convert.ToInt32(r["unitclass"]), (UNIT)Convert.ToInt32(r["unit"]),
            Convert.ToString(r["customunit"]));
      }

      /// <summary>
      /// Rows come in id_prop order, and an id that props already holds is skipped, so earlier
      /// entries win and repeated calls add nothing twice.
      /// </summary>
      public static void LoadCatsProp(int idCat, CatPropLT props)
      {
         using (var cn = Access.OpenProductDb())
            foreach (DataRow r in Access.Query(cn, "SELECT * FROM cats_prop WHERE id_cat = @id ORDER BY id_prop", "@id", idCat).Rows)
               if (!props.HasProp(Convert.ToInt32(r["id_prop"]))) props.Add(PropFromRow(r));
      }

      /// <summary>Adds the documents of category idCat to cat.</summary>
      public static bool LoadCatDoc(int idCat, I_Category cat, DOCATTRIB[] attribs)
      {
         using (var cn = Access.OpenProductDb())
         {
            DataTable t = Access.Query(cn, "SELECT * FROM documents WHERE id_cat = @id ORDER BY id_doc", "@id", idCat);
            foreach (DataRow r in t.Rows)
            {
               // A document that cat already holds by id is skipped, so loading the same category
               // again adds only the rows that are new.
               if (cat.GetDocByID(Convert.ToInt32(r["id_doc"])) != null) continue;
               I_Document d = cat.getNew();
               d.SetDBData(r);
               cat.Add(d);
            }
            // Reaching here always returns true, even when the category has no documents.
            return true;
         }
      }

      /// <summary>Reads the property values of the documents of category idCat that cat holds.</summary>
      public static bool LoadCatDocProps(int idCat, I_Category cat)
      {
         using (var cn = Access.OpenProductDb())
         {
            // The property list is read first, so each value below can take its class from its
            // property. LoadCatsProp opens its own connection next to cn.
            var props = new CatPropLT();
            LoadCatsProp(idCat, props);
            // The join restricts the values to documents of this category.
            DataTable t = Access.Query(cn, "SELECT v.id_doc, v.id_prop, v.numval, v.strval, v.prop_format FROM prop_vals v JOIN documents d ON d.id_doc = v.id_doc WHERE d.id_cat = @id", "@id", idCat);
            foreach (DataRow r in t.Rows)
            {
               I_Document d = cat.GetDocByID(Convert.ToInt32(r["id_doc"]));
               // Values of documents that cat does not hold are ignored.
               if (d == null) continue;
               int idProp = Convert.ToInt32(r["id_prop"]);
               I_SMAPProperty p = props.GetProp(idProp);
               // A NULL numval becomes 0. A property missing from cats_prop falls back to
               // PROP_CLASS.STRING.
               var v = new PropValTwin(idProp, r["numval"] is DBNull ? 0 : Convert.ToDouble(r["numval"]), Convert.ToString(r["strval"]),
                  p == null ? PROP_CLASS.STRING : p.SmapTyp, (VAL_FORMAT)Convert.ToInt32(r["prop_format"]));
               // Values are appended, so each call adds its values again to documents that already
               // have them.
               d.Properties.Add(v);
            }
            return true;
         }
      }
   }

   public static class DBDoc
   {
      /// <summary>Fills doc from the documents row of filePath; doc keeps ID -1 when there is none.</summary>
      public static void GetDoc(string filePath, I_Document doc, DOCATTRIB[] attribs)
      {
         using (var cn = Access.OpenProductDb())
         {
            // COLLATE NOCASE matches paths without regard to ASCII case; with several matches only
            // the first row is used.
            DataTable t = Access.Query(cn, "SELECT * FROM documents WHERE filepath = @p COLLATE NOCASE", "@p", filePath);
            if (t.Rows.Count > 0) doc.SetDBData(t.Rows[0]);
         }
      }

      /// <summary>The path of the document with that file name (without extension), or "#".</summary>
      public static string GetDocByFilename(string fileName)
      {
         using (var cn = Access.OpenProductDb())
         {
            DataTable t = Access.Query(cn, "SELECT filepath FROM documents WHERE filename = @f COLLATE NOCASE", "@f", fileName);
            // "#" is the no-match marker, and FileServer.CheckExistingManaged tests for exactly
            // this value.
            return t.Rows.Count == 0 ? "#" : Convert.ToString(t.Rows[0][0]);
         }
      }

      public static int Get_DocID_By_FilePath(string filePath)
      {
         using (var cn = Access.OpenProductDb())
         using (var cmd = Access.Command(cn, "SELECT id_doc FROM documents WHERE filepath = @p COLLATE NOCASE", "@p", filePath))
         {
            object o = cmd.ExecuteScalar();
            // ExecuteScalar gives null when no row matches and DBNull when the id is NULL; both
            // become -1, the same marker GetDoc leaves in an unfilled document.
            return o == null || o is DBNull ? -1 : Convert.ToInt32(o);
         }
      }

      public static int Get_DocID_By_GUIDVer(string guid, int version)
      {
         using (var cn = Access.OpenProductDb())
         using (var cmd = Access.Command(cn, "SELECT id_doc FROM documents WHERE aguid = @g AND version = @v", "@g", guid, "@v", version))
         {
            object o = cmd.ExecuteScalar();
            return o == null || o is DBNull ? -1 : Convert.ToInt32(o);
         }
      }

      /// <summary>
      /// An id with no row changes nothing and raises no error.
      /// </summary>
      public static void UpdateStatus(int idDoc, int status)
      {
         using (var cn = Access.OpenProductDb())
         using (var cmd = Access.Command(cn, "UPDATE documents SET status = @s WHERE id_doc = @id", "@s", status, "@id", idDoc))
            cmd.ExecuteNonQuery();
      }

      public static void AddLink(int idMaster, int idDoc, LinkType type)
      {
         using (var cn = Access.OpenProductDb())
         {
            // Deleting the same (master, doc, type) first keeps the insert below from duplicating
            // it, so each triple ends up as one row. The type is stored as its integer value.
            using (var del = Access.Command(cn, "DELETE FROM links WHERE id_master = @m AND id_doc = @d AND type = @t", "@m", idMaster, "@d", idDoc, "@t", (int)type))
               del.ExecuteNonQuery();
            using (var cmd = Access.Command(cn, "INSERT INTO links (id_master, id_doc, type) VALUES (@m, @d, @t)", "@m", idMaster, "@d", idDoc, "@t", (int)type))
               cmd.ExecuteNonQuery();
         }
      }
   }

   public static class Administrative
   {
      /// <summary>Records a folder once.</summary>
      public static void Add_Path(string path, bool std)
      {
         using (var cn = Access.OpenProductDb())
         {
            // The existence test is case-insensitive, like the document lookups, so "C:\A" and
            // "c:\a" count as one folder.
            using (var q = Access.Command(cn, "SELECT COUNT(*) FROM paths WHERE path = @p COLLATE NOCASE", "@p", path))
               if (Convert.ToInt32(q.ExecuteScalar()) > 0) return;
            // pathtype is always written as the text '-1', and std as 1 or 0.
            using (var cmd = Access.Command(cn, "INSERT INTO paths (path, pathtype, std) VALUES (@p, '-1', @s)", "@p", path, "@s", std ? 1 : 0))
               cmd.ExecuteNonQuery();
         }
      }
   }

   public static class DBCreator
   {
      /// <summary>The database "server" here is the folder of the database files.</summary>
      public static bool IsServerOn(string server, string user, string pwd)
      {
         // The credentials take no part in this. Creating the folder also tests it: any exception,
         // such as a null or invalid path or a refused access, returns false.
         try
         {
            Directory.CreateDirectory(server);
            return Directory.Exists(server);
         }
         catch (Exception)
         {
            return false;
         }
      }

      public static bool IsDBExist(string server, string prefix, string name, string user, string pwd)
      {
         // Only the file's presence is tested, using the same name rule as ConnectDB.
         return File.Exists(Access.DbFilePath(server, prefix, name));
      }

      /// <summary>Creates the database with its tables (if it is not there) and makes it the current one.</summary>
      public static void ConnectDB(string server, string name, string user, string pwd, I_PropArray stdProperties, Settings.eTargetPlatform platform, bool upgrade)
      {
         try
         {
            // The file is opened with mustExist false, and Schema.Create then adds any tables that
            // are missing.
            using (var cn = Access.OpenFile(Access.DbFilePath(server, Access.DB_PREFIX, name), false))
               Schema.Create(cn);
         }
         catch (Exception ex)
         {
            // Any failure on the way comes out as DBCannotConnectException, with the original
            // exception kept as its inner exception.
            throw new DBCannotConnectException(ex.Message, ex);
         }
         // Set only after the schema step succeeds, so a failed connection leaves the current
         // database folder unchanged.
         Settings.DBServer = server;
      }
   }
}
