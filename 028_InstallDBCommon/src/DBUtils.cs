using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;
using BRIDAVEX.Base;
using BRIDAVEX.Base.DB;
using BRIDAVEX.Base.DB.Executive;

namespace InstallDBCommon
{
   /// <summary>
   /// Copies the standard parts from the install database into the standard-parts database. SQL
   /// Server and LocalDB do not run here, so both databases are SQLite files, the variant the
   /// constants foresee (SQLITE_GET_ALL_DB_TABLES): the install database is
   /// QuickDB_V18_00.sqlite in the program folder (or InstallDbFolder), the standard-parts database
   /// the product database of the settings.
   /// </summary>
   public static class DBUtils
   {
      /// <summary>The folder of the install database; the program folder unless set.</summary>
      public static string InstallDbFolder = AppDomain.CurrentDomain.BaseDirectory;

      public static string InstallDbPath { get { return Path.Combine(InstallDbFolder, Constants.INSTALL_DB_NAME + ".sqlite"); } }

      /// <summary>Tables that hold settings only; a database with rows in no other table is empty.</summary>
      private static readonly string[] SettingsTables = { Constants.DBCONFIG_TBL_NAME, Constants.DBCONFIG_SQLITE_TBL_NAME };

      /// <summary>Tables whose rows are taken for the chosen language (and language 2) only.</summary>
      private static readonly string[] LanguageTables = { Constants.LNGCAT_TBL_NAME, Constants.LNGDOC_TBL_NAME, Constants.LNGPROP_TBL_NAME };

      private static List<string> GetTables(SqliteConnection cn)
      {
         var names = new List<string>();
         foreach (DataRow r in Access.Query(cn, Constants.SQLITE_GET_ALL_DB_TABLES).Rows)
            names.Add(Convert.ToString(r[Constants.SQLLITE_CATALOG_TABLE_NAME]));
         return names;
      }

      private static long Count(SqliteConnection cn, string table)
      {
         using (var cmd = Access.Command(cn, "SELECT COUNT(*) FROM \"" + table.Replace("\"", "\"\"") + "\""))
            return Convert.ToInt64(cmd.ExecuteScalar());
      }

      /// <summary>True when the standard-parts database holds rows in none but its settings tables.</summary>
      public static bool IsDbEmpty()
      {
         using (var cn = Access.OpenProductDb())
            return IsDbEmpty(cn);
      }

      internal static bool IsDbEmpty(SqliteConnection cn)
      {
         foreach (string t in GetTables(cn))
         {
            if (SettingsTables.Contains(t, StringComparer.OrdinalIgnoreCase)) continue;
            if (Count(cn, t) > 0) return false;
         }
         return true;
      }

      /// <summary>Opens the install database at its default path; throws DBCannotConnectException when it is not there.</summary>
      public static void TestInstallDbByNameAndDefaultPathConnection()
      {
         using (var cn = Access.OpenFile(InstallDbPath, true))
            GetTables(cn);
      }

      public static void LoadStandardPartsDbFromInstallDb(int lang, string standardFolder, List<int> catItems, List<int> normIds)
      {
         using (var src = Access.OpenFile(InstallDbPath, true))
         using (var dst = Access.OpenProductDb())
            Load(src, dst, lang, standardFolder, catItems, normIds);
      }

      /// <summary>
      /// Replaces the rows of every install table in dst: the categories of catItems (scatalog)
      /// and normIds (id_norm), their documents, property values and texts, the texts for lang and
      /// language 2, and all rows of the other tables. The documents' paths, stored relative in
      /// the install database, are then put under standardFolder; a source path of '#', which
      /// marks none, stays as it is.
      /// </summary>
      internal static void Load(SqliteConnection src, SqliteConnection dst, int lang, string standardFolder, List<int> catItems, List<int> normIds)
      {
         Schema.Create(dst);
         var dstTables = GetTables(dst);
         var args = new List<object>();
         string catWhere = CategoryFilter(catItems, normIds, args);
         foreach (string table in GetTables(src))
         {
            if (SettingsTables.Contains(table, StringComparer.OrdinalIgnoreCase) || table.Equals(Constants.PATHS_TBL_NAME, StringComparison.OrdinalIgnoreCase))
               continue;
            if (!dstTables.Contains(table, StringComparer.OrdinalIgnoreCase))
               CreateLike(src, dst, table);

            string sql;
            string t = table.ToLowerInvariant();
            if (t == Constants.CATEGORIES_TABLE_NAME)
               sql = string.Format(Constants.INSTALL_DB_SELECT_ALL_FROM_CATEGORIES_WITH_ID_NORM_FILTER, table, catWhere);
            else if (t == Constants.DOCUMENTS_TABLE_NAME)
               sql = string.Format(Constants.INSTALL_DB_SELECT_ALL_FROM_DOCUMENTS_WITH_ID_NORM_FILTER, table, DocWhere(catWhere));
            else if (t == Constants.PROP_VALS_TABLE_NAME)
               sql = string.Format(Constants.INSTALL_DB_SELECT_ALL_FROM_PROP_VALS_WITH_ID_NORM_FILTER, table,
                  "WHERE id_doc IN (SELECT id_doc FROM documents " + DocWhere(catWhere) + ")");
            else if (t == Constants.CATS_PROP_TABLE_NAME)
               sql = string.Format(Constants.SELECT_ALL_FROM_TABLE_WITH_ID_NORM_FILTER, table, "WHERE id_cat IN (SELECT id_cat FROM categories " + catWhere + ")");
            else if (LanguageTables.Contains(t))
               sql = string.Format(Constants.INSTALL_DB_SELECT_ALL_FROM_TABLE_WHERE_LANGUAGE, table, "@lang");
            else
               sql = string.Format(Constants.SELECT_ALL_FROM_TABLE, table);

            var pars = new List<object>(args) { "@lang", lang };
            DataTable rows = Access.Query(src, sql, pars.ToArray());
            Copy(dst, table, rows);
         }

         using (var tr = dst.BeginTransaction())
         {
            Exec(dst, string.Format(Constants.SQLSERVER_DELETE_FROM, Constants.PATHS_TBL_NAME));
            Exec(dst, "INSERT INTO paths (path, pathtype, std) VALUES (@p, '-1', -1)", "@p", standardFolder);
            Exec(dst, "UPDATE documents SET filepath = (SELECT path FROM paths) || '\\' || filepath");
            Exec(dst, "UPDATE documents SET sourcefilepath = (SELECT path FROM paths) || '\\' || sourcefilepath WHERE sourcefilepath NOT IN ('#')");
            Exec(dst, string.Format(Constants.SQLSERVER_DELETE_FROM, Constants.DBCONFIG_TBL_NAME));
            Exec(dst, "INSERT INTO dbconfig (version, deflang) VALUES (@v, @l)", "@v", Constants.STD_PARTS_CURRENT_VERSION, "@l", lang);
            tr.Commit();
         }
      }

      private static string CategoryFilter(List<int> catItems, List<int> normIds, List<object> args)
      {
         var parts = new List<string>();
         if (catItems != null && catItems.Count > 0)
            parts.Add("scatalog IN (" + string.Join(",", catItems.Select((c, i) => { args.Add("@c" + i); args.Add(c); return "@c" + i; })) + ")");
         if (normIds != null && normIds.Count > 0)
            parts.Add("id_norm IN (" + string.Join(",", normIds.Select((n, i) => { args.Add("@n" + i); args.Add(n); return "@n" + i; })) + ")");
         return parts.Count == 0 ? "" : "WHERE " + string.Join(" AND ", parts);
      }

      private static string DocWhere(string catWhere)
      {
         return catWhere == "" ? "" : "WHERE id_cat IN (SELECT id_cat FROM categories " + catWhere + ")";
      }

      private static void CreateLike(SqliteConnection src, SqliteConnection dst, string table)
      {
         using (var cmd = Access.Command(src, "SELECT sql FROM sqlite_master WHERE type='table' AND name = @n", "@n", table))
            Exec(dst, Convert.ToString(cmd.ExecuteScalar()));
      }

      private static void Exec(SqliteConnection cn, string sql, params object[] nameValues)
      {
         using (var cmd = Access.Command(cn, sql, nameValues))
         {
            cmd.CommandTimeout = Constants.COMMAND_TIMEOUT;
            cmd.ExecuteNonQuery();
         }
      }

      /// <summary>Deletes the rows of table in dst and inserts rows, BATCH_SIZE rows per transaction.</summary>
      private static void Copy(SqliteConnection dst, string table, DataTable rows)
      {
         Exec(dst, string.Format(Constants.SQLSERVER_DELETE_FROM, table));
         if (rows.Rows.Count == 0) return;
         var cols = rows.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToList();
         string sql = "INSERT INTO \"" + table + "\" (" + string.Join(",", cols.Select(c => "\"" + c + "\"")) + ") VALUES ("
            + string.Join(",", cols.Select((c, i) => "@p" + i)) + ")";
         for (int start = 0; start < rows.Rows.Count; start += Constants.BATCH_SIZE)
         {
            using (var tr = dst.BeginTransaction())
            using (var cmd = new SqliteCommand(sql, dst, tr))
            {
               for (int i = 0; i < cols.Count; i++) cmd.Parameters.Add(new SqliteParameter("@p" + i));
               for (int r = start; r < Math.Min(start + Constants.BATCH_SIZE, rows.Rows.Count); r++)
               {
                  for (int i = 0; i < cols.Count; i++) cmd.Parameters[i].Value = rows.Rows[r][i];
                  cmd.ExecuteNonQuery();
               }
               tr.Commit();
            }
         }
      }
   }
}
