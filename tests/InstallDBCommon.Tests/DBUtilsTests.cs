/*
 * Tests that DBUtils.Load copies an installation SQLite database into a second database, keeping
 * only the chosen catalogue, norms and language. Each test instance gets its own temp folder,
 * created in the constructor and deleted in Dispose. InstallDb fills install.sqlite in that folder
 * with three categories and their documents, property values, language texts and an extra cs_def
 * table. Each test then loads into std.sqlite and reads the result back with Scalar or
 * Access.Query.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Mono.Data.Sqlite;
using BRIDAVEX.Base.DB.Executive;
using Xunit;

namespace InstallDBCommon.Tests
{
   /// <summary>The load behind the licence check, on two SQLite databases.</summary>
   public class DBUtilsTests : IDisposable
   {
      /// <summary>
      /// The GUID in "N" format makes the folder unique for each test instance, so no two tests
      /// share database files.
      /// </summary>
      private readonly string _dir = Path.Combine(Path.GetTempPath(), "dbutils_" + Guid.NewGuid().ToString("N"));

      public DBUtilsTests() { Directory.CreateDirectory(_dir); }
      /// <summary>
      /// Delete errors are ignored, so a file still held open cannot fail a test whose asserts have
      /// already passed.
      /// </summary>
      public void Dispose() { try { Directory.Delete(_dir, true); } catch { } }

      private static void Exec(SqliteConnection cn, string sql)
      {
         using (var cmd = new SqliteCommand(sql, cn)) cmd.ExecuteNonQuery();
      }

      private SqliteConnection InstallDb()
      {
         // The caller owns the returned connection and disposes it; the tests do this with using.
         var cn = Access.OpenFile(Path.Combine(_dir, "install.sqlite"), false);
         BRIDAVEX.Base.DB.Schema.Create(cn);
         // Category 2 differs from category 1 in its norm (2) and category 3 in its catalogue (9),
         // so the first test's expectation that only category 1 remains checks both filters.
         Exec(cn, "INSERT INTO categories (id_cat, specification, scatalog, id_norm, aguid, version) VALUES (1, 'Screw', 1, 1, 'c1', 1), (2, 'Nut', 2, 2, 'c2', 1), (3, 'Pipe', 9, 1, 'c3', 1)");
         // Documents 20 and 30 carry '#' as their source path, which the second test expects to
         // survive; document 10's relative paths are the ones expected to get the base path.
         Exec(cn, "INSERT INTO documents (id_doc, filepath, sourcefilepath, id_cat) VALUES (10, 'iso\\m6.par', 'iso\\src.par', 1), (20, 'din\\m8.par', '#', 2), (30, 'pipe\\p.par', '#', 3)");
         Exec(cn, "INSERT INTO prop_vals (id_doc, id_prop, numval, strval, prop_format) VALUES (10, 1, 6, '6', 0), (20, 1, 8, '8', 0), (30, 1, 20, '20', 0)");
         // Category 1 has texts in languages 2, 3 and 5; with default language 3 the first test
         // expects two rows and none for language 5.
         Exec(cn, "INSERT INTO lngcat (id_cat, id_lang, text) VALUES (1, 2, 'Screw'), (1, 3, 'Schraube'), (1, 5, 'Vis')");
         // cs_def is made here rather than by Schema.Create, and the first test expects its row to
         // be copied as well.
         Exec(cn, "CREATE TABLE cs_def (id INTEGER, name TEXT)");
         Exec(cn, "INSERT INTO cs_def VALUES (1, 'default')");
         return cn;
      }

      private static long Scalar(SqliteConnection cn, string sql)
      {
         using (var cmd = new SqliteCommand(sql, cn)) return Convert.ToInt64(cmd.ExecuteScalar());
      }

      [Fact]
      public void LoadTakesTheChosenCatalogueNormsAndLanguage()
      {
         using (var src = InstallDb())
         using (var dst = Access.OpenFile(Path.Combine(_dir, "std.sqlite"), false))
         {
            BRIDAVEX.Base.DB.Schema.Create(dst);
            // This is asserted before Load so that the later False shows Load wrote rows.
            Assert.True(DBUtils.IsDbEmpty(dst));

            DBUtils.Load(src, dst, 3, "/std", new List<int>(Constants.MachineryCatalogItems), new List<int> { 1 });

            Assert.False(DBUtils.IsDbEmpty(dst));
            Assert.Equal(1, Scalar(dst, "SELECT COUNT(*) FROM categories"));
            Assert.Equal(1, Scalar(dst, "SELECT id_cat FROM categories"));
            Assert.Equal(1, Scalar(dst, "SELECT COUNT(*) FROM documents"));
            Assert.Equal(1, Scalar(dst, "SELECT COUNT(*) FROM prop_vals"));
            Assert.Equal(2, Scalar(dst, "SELECT COUNT(*) FROM lngcat"));
            Assert.Equal(0, Scalar(dst, "SELECT COUNT(*) FROM lngcat WHERE id_lang = 5"));
            Assert.Equal(1, Scalar(dst, "SELECT COUNT(*) FROM cs_def"));
            DataTable doc = Access.Query(dst, "SELECT filepath, sourcefilepath FROM documents");
            // The base path and the stored path are joined with a backslash: "/std" and
            // "iso\m6.par" give "/std\iso\m6.par".
            Assert.Equal("/std\\iso\\m6.par", doc.Rows[0][0]);
            Assert.Equal("/std\\iso\\src.par", doc.Rows[0][1]);
            Assert.Equal(3, Scalar(dst, "SELECT deflang FROM dbconfig"));
            Assert.Equal("/std", Access.Query(dst, "SELECT path FROM paths").Rows[0][0]);
         }
      }

      [Fact]
      public void LoadKeepsTheNoSourceMark()
      {
         using (var src = InstallDb())
         using (var dst = Access.OpenFile(Path.Combine(_dir, "std.sqlite"), false))
         {
            // Unlike the first test, dst gets no Schema.Create, and both filters are null; all
            // three documents are expected, as the count of two '#' rows shows.
            DBUtils.Load(src, dst, 3, "/std", null, null);

            Assert.Equal("/std\\iso\\src.par", Access.Query(dst, "SELECT sourcefilepath FROM documents WHERE id_doc = 10").Rows[0][0]);
            Assert.Equal(2, Scalar(dst, "SELECT COUNT(*) FROM documents WHERE sourcefilepath = '#'"));
         }
      }
   }
}
