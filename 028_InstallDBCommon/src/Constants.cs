/*
 * Holds the names, connection strings and SQL text used to build and fill the install database and
 * the standard parts database on SQL Server and SQLite. The connection strings are built once from
 * the LocalDB server name read at type initialization. Most SQL templates hold {n} slots filled by
 * string.Format, and the inserted text goes into the SQL as is. The two documents path updates
 * strip the stored base path from file paths, and the two standard-parts updates add it back.
 */
using BRIDAVEX.Base.DB.Executive;

namespace InstallDBCommon
{
    public class Constants
    {
        public const string INSTALL_DB_NAME = "QuickDB_V18_00";
        public const string INSTALL_DB_MDF_NAME = "QuickDB_V18_00_Data";
        public const string INSTALL_DB_MDF = "QuickDB_V18_00.mdf";
        public const string INSTALL_DB_LDF_NAME = "QuickDB_V18_00_Log";
        public const string INSTALL_DB_LDF = "QuickDB_V18_00.ldf";
        public const string STD_PARTS_CURRENT_VERSION = "18.00";

        public const string STANDARD_PARTS_DB_LOADER_ERR_LOG_NAME = "StandardPartsDBLoaderErrLog.txt";

        /// <summary>
        /// Static fields are set in textual order, so this line must stay above the three
        /// connection strings that use it; moved below them, it would still be null there and they
        /// would start with "Server=;".
        /// </summary>
        public static string LOCAL_DB_VERSION = Access.GetLocalDbConnectionVersion();

        /// <summary>
        /// With no catalog named, this connects to the login's default database.
        /// </summary>
        public static string INSTALL_DB_MASTER_CONN_STRING = "Server=" + LOCAL_DB_VERSION + ";Integrated Security=true";
        public static string INSTALL_DB_CATALOG_BY_NAME_CONN_STRING = "Server=" + LOCAL_DB_VERSION + ";Initial Catalog={0};Integrated Security=true";
        /// <summary>
        /// {0} is a database file path to attach, and Connect Timeout is in seconds.
        /// </summary>
        public static string INSTALL_DB_CATALOG_BY_PATH_CONN_STRING = "Server=" + LOCAL_DB_VERSION + ";AttachDbFilename={0};Integrated Security=true;Connect Timeout=500;";

        public static readonly int[] MachineryCatalogItems = new int[] { 1, 2, 3, 4 };
        public static readonly int[] PipingCatalogItems = new int[] { 9 };

        public const string DBCONFIG_TBL_NAME = "dbconfig";
        public const string PATHS_TBL_NAME = "paths";
        public const string ALANGUAGE_TBL_NAME = "alanguage";
        public const string LNGCAT_TBL_NAME = "lngcat";
        public const string LNGDOC_TBL_NAME = "lngdoc";
        public const string LNGPROP_TBL_NAME = "lngprop";
        public const string PRIORITY_TBL_NAME = "priority";
        public const string CATEGORIES_TABLE_NAME = "categories";
        public const string DOCUMENTS_TABLE_NAME = "documents";
        public const string PROP_VALS_TABLE_NAME = "prop_vals";
        public const string BC_TABLE_NAME = "bc";
        public const string FW_TABLE_NAME = "fw";
        public const string CAT_DEFAULT_TABLE_NAME = "catdefault";
        public const string INT_VALS_TABLE_NAME = "int_vals";
        public const string LINKS_TABLE_NAME = "links";
        public const string CS_VAL_TABLE_NAME = "cs_val";
        public const string CS_VAL_SEC_TABLE_NAME = "cs_val_sec";
        public const string CS_VAL_NORM_TABLE_NAME = "cs_val_norm";
        public const string CS_DEF_TABLE_NAME = "cs_def";
        public const string CATS_PROP_TABLE_NAME = "cats_prop";
        public const string DBCONFIG_SQLITE_TBL_NAME = "dbconfig_sqlite";

        /// <summary>
        /// This is the result column holding each table name from SQLSERVER_GET_ALL_DB_TABLES, and
        /// the next constant is the same column for SQLITE_GET_ALL_DB_TABLES.
        /// </summary>
        public const string SQL_SERVER_CATALOG_TABLE_NAME = "TABLE_NAME";
        public const string SQLLITE_CATALOG_TABLE_NAME = "name";

        public const string SELECT_ALL_FROM_TABLE = "SELECT * FROM {0}";
        /// <summary>
        /// {1} is appended after the table name, so it must be empty or hold its own WHERE clause.
        /// </summary>
        public const string SELECT_ALL_FROM_TABLE_WITH_ID_NORM_FILTER = "SELECT * FROM {0} {1}";
        public const string SELECT_ALL_FROM_TABLE_WITH_AGUID_ID_NORM_FILTER = "SELECT * FROM {0} {1}";
        /// <summary>
        /// Rows with id_lang 2 are always read, along with the language given in {1}.
        /// </summary>
        public const string INSTALL_DB_SELECT_ALL_FROM_TABLE_WHERE_LANGUAGE = "SELECT * FROM {0} WHERE id_lang IN (2,{1})";
        /// <summary>
        /// {2} follows an existing WHERE, so it must be empty or start with AND.
        /// </summary>
        public const string INSTALL_DB_SELECT_ALL_FROM_TABLE_WHERE_LANGUAGE_WITH_ID_NORM_FILTER = "SELECT * FROM {0} WHERE id_lang IN (2,{1}) {2}";
        public const string INSTALL_DB_SELECT_ALL_FROM_CATEGORIES_WITH_ID_NORM_FILTER = "SELECT id_cat,branch,specification,scatalog,id_norm,aguid,version,navigation,dxfcode FROM {0} {1}";
        public const string INSTALL_DB_SELECT_ALL_FROM_DOCUMENTS_WITH_ID_NORM_FILTER = "SELECT id_doc,filepath,sourcefilepath,status,type,revision,version,id_cat,priority,ivariant,origdoc,parentdoc,lastrev,aguid,partfile,linkfn,filename FROM {0} {1}";
        public const string INSTALL_DB_SELECT_ALL_FROM_PROP_VALS_WITH_ID_NORM_FILTER = "SELECT id_doc,id_prop,numval,strval,prop_format FROM {0} {1}";

        public const string SQLSERVER_GET_ALL_DB_TABLES = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES where TABLE_CATALOG = '{0}'";

        /// <summary>
        /// This drops the base path and one separator character from the front, so it assumes each
        /// filePath starts with that path. With path "C:\Parts" (8 characters), "C:\Parts\a\b.prt"
        /// (16) keeps its right 16 - 9 = 7 characters: "a\b.prt". The subquery needs exactly one
        /// row in paths.
        /// </summary>
        public const string INSTALL_DB_UPDATE_DOC_FILEPATH = "UPDATE documents SET filePath = RIGHT(filePath, LEN(filePath) - (select LEN(path) + 1 from paths)) from documents";
        public const string INSTALL_DB_UPDATE_DOC_SRCFILEPATH = "UPDATE documents SET sourcefilepath = RIGHT(sourcefilepath, LEN(sourcefilepath) - (select LEN(path) + 1 from paths)) from documents where sourcefilepath not in ('#')";

        /// <summary>
        /// This is the reverse of INSTALL_DB_UPDATE_DOC_FILEPATH: "a\b.prt" becomes
        /// "C:\Parts\a\b.prt".
        /// </summary>
        public const string STD_PARTS_DB_UPDATE_DOC_FILEPATH = "UPDATE documents SET filePath = (select path from paths) + '\\' + filePath from documents";
        /// <summary>
        /// Like the install-side update, this skips '#' values, so they are left as they are.
        /// </summary>
        public const string STD_PARTS_DB_UPDATE_DOC_SRCFILEPATH = "UPDATE documents SET sourcefilepath = (select path from paths) + '\\' + sourcefilepath from documents where sourcefilepath not in ('#')";

        public const string SQLITE_GET_ALL_DB_TABLES = "SELECT name FROM sqlite_master WHERE type='table'";

        public const string SQLSERVER_GET_COUNT_FROM_DBCONFIG = "SELECT COUNT(*) FROM dbo.DbConfig";
        /// <summary>
        /// {0} is inserted without quotes.
        /// </summary>
        public const string SQLSERVER_UPDATE_DBCONFIG_LANGUAGE = "UPDATE dbo.DbConfig SET deflang = {0}";
        public const string SQLSERVER_INSERT_DBCONFIG_VERSION_LANGUAGE = "INSERT INTO dbo.DbConfig VALUES({0},{1})";

        public const string SQLSERVER_GET_COUNT_FROM_PATHS = "SELECT COUNT(*) FROM dbo.Paths";
        /// <summary>
        /// Unlike the insert below, {0} is not quoted here, so the caller must pass a quoted SQL
        /// literal.
        /// </summary>
        public const string SQLSERVER_UPDATE_PATHS = "UPDATE dbo.paths SET path = {0}";
        public const string SQLSERVER_INSERT_PATHS_PATH = "INSERT INTO dbo.Paths VALUES('{0}','-1',-1)";

        public const string SQLSERVER_GET_COUNT_FROM_DOCUMENTS = "SELECT COUNT(*) FROM dbo.Documents";
        public const string SQLSERVER_GET_COUNT_FROM_CATEGORIES = "SELECT COUNT(*) FROM dbo.Categories";

        public const string SQLSERVER_DELETE_FROM = "DELETE FROM {0}";
        /// <summary>
        /// This gives day first and a 24-hour hour with no leading zero, so 9:05 prints as "9:05".
        /// In .NET custom formats, "/" becomes the culture's date separator.
        /// </summary>
        public const string ERR_LOG_DATETIME_FORMAT = "dd/MM/yyyy H:mm";

        public const int COMMAND_TIMEOUT = 500;

        public const int BATCH_SIZE = 10000;
    }
}
