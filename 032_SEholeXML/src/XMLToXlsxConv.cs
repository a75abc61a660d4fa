/*
 * Builds xlsx hole-database workbooks from a list of thread records for one standard, using the
 * Open XML SDK. ConvertHolesToXlsxFile finds the template path from the registry (getCustomPath)
 * and checks it (LocationOfExecutable). Write_Out_File_Data then turns the records into parallel
 * column lists. Write_Excel_XLSX creates the output once per unit, from the template or from
 * scratch, and fills the Simple and Threaded sheets column by column through InsertArray_Column,
 * which opens, edits and saves the file on each call. Outcomes go into passed and failed message
 * lists that end up in Output_Log.txt. All state lives in static fields, so these steps must run
 * in that order.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.IO;

using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System.Globalization;
using Microsoft.Win32;
using DocumentFormat.OpenXml;

namespace SEholeXML
{
    /// <summary>
    /// All fields are static, so the class holds one conversion's context at a time.
    /// ConvertHolesToXlsxFile recreates the log lists. It does not reset the per-unit file flags,
    /// the collected diameters or the once-only console flags.
    /// </summary>
    class XMLToXlsxConv
    {
        // Constants and variables for generating *.xlsx files.
        private static string sOutputLog = null;
        private static string sLocalizedTemplate = null;
        /// <summary>
        /// Folder of the running executable, filled by LocationOfExecutable and used to build
        /// sOutputLog.
        /// </summary>
        private static string sEXEPath = null;
        /// <summary>
        /// True only when customPath names an existing workbook with exactly six sheets;
        /// Write_Excel_XLSX then copies that workbook instead of building one from scratch.
        /// </summary>
        private static Boolean bHoleTemplate_Found = false;


        /// <summary>
        /// Template path built by getCustomPath, ending in
        /// \Custom\HoleDatabaseConverter\bin\Holes.xlsx. When no install path is found it keeps its
        /// previous value, which starts as null.
        /// </summary>
        private static string customPath = null;
        
        /// <summary>
        /// Per-unit flags passed by ref to Write_Excel_XLSX, which sets the matching one once the
        /// file for that unit has been made. While a flag is set, later calls write into the
        /// existing file instead of creating it. ConvertHolesToXlsxFile does not reset them.
        /// </summary>
        private static Boolean bInch = false;
        private static Boolean bMetric = false;


        /// <summary>
        /// Unit text for the current table. Write_Out_File_Data sets it to mm for each of its six
        /// recognized standard names, and Write_Excel_XLSX compares it case-insensitively with mm
        /// and inch.
        /// </summary>
        private static string sUnit = null;

        /// <summary>
        /// Table name given to ConvertHolesToXlsxFile. It picks the output file name in GetFullPath
        /// and decides whether the machining row layout is used.
        /// </summary>
        private static string standardName = null;


        /// <summary>
        /// Summary counters for the log. nPassed and nFailed are taken from the sizes of the two
        /// message lists after conversion; nTotal_Files_To_Convert is printed as it stands.
        /// </summary>
        private static int nTotal_Files_To_Convert = 0;
        private static int nPassed = 0;
        private static int nFailed = 0;


        private enum Header
        {
            BeginInch = 1,
            EndInch,
            BeginMetric,
            EndMetric,
            BeginStraightPipe,
            EndStraightPipe,
            BeginTaperPipe,
            EndTaperPipe,
            NotDefined,
        }

        /// <summary>
        /// Threaded is used as a 1-based sheet position; 4 is the Threaded sheet in the order
        /// CreateFile_From_Scratch adds sheets.
        /// </summary>
        private enum SheetName
        {
            Units = 1,
            Simple = 2,
            Threaded = 4,
        }

        /// <summary>
        /// Distinct column E values written by Write_Excel_XLSX, split by unit. This class only
        /// adds to them, so they grow across conversions in one process. Contains uses each
        /// element's Equals, so the strings "10" and "10.0" count as different entries.
        /// </summary>
        public static ArrayList aMetricSimpleDia = new ArrayList();
        public static ArrayList aStandardSimpleDia = new ArrayList();

        public static int inchFileFlagOutput = 0;  //This is an indicator to not output multiple lines indicating where the file has been migrated to.
        public static int metricFileFlagOutput = 0;//This is an indicator to not output multiple lines indicating where the file has been migrated to.

        /// <summary>
        /// Message lists for the summary log, recreated by each ConvertHolesToXlsxFile call. They
        /// must exist before Add_Msg_To_Array is used, which drops exact duplicates.
        /// </summary>
        public static ArrayList aFailed_LogInfo;
        public static ArrayList aPassed_LogInfo;

        // Header for threaded excel file.
        private static string sThreaded_Header = "Thread Type - Standard(1). Straight(2) or Tapered(3),Sub Type,Thread Family,Size,Nominal Diameter," +
            "Tap Drill Diameter,Internal Minor,External Minor,Outside Pipe Diameter,Length For External Threads,Inside Pipe Diameter,Length For Internal Threads," +
            "Thread Height,Thread Type External,Thread Type Internal,Start Chamfer Offset,Start Chamfer Angle,End Chamfer Offset,End Chamfer Angle,Hole Depth,V Bottom Angle,Pitch";
        // Header for simple excel file.
        private static string sSimple_Header = "Sub Type,Size,Fit,Hole Diameter,Start Chamfer Offset,Start Chamfer Angle,End Chamfer Offset," +
            "End Chamfer Angle,Hole Depth,V Bottom Angle";
        // Header for counterbore excel file.
        private static string sCounterbore = "Sub Type,Size,Fit,Hole Diameter,Counterbore Diameter,Counterbore Depth,Start Chamfer Offset," +
            "Start Chamfer Angle,Neck Chamfer Offset,Neck Chamfer Angle,End Chamfer Offset,End Chamfer Angle,Hole Depth,V Bottom Angle";
        // Header for countersink excel file.
        private static string sCountersink = "Sub Type,Size,Fit,Hole Diameter,Countersink Diameter,Countersink Angle,Countersink Head Clearance," +
            "Start Chamfer Offset,Start Chamfer Angle,End Chamfer Offset,End Chamfer Angle,Hole Depth,V Bottom Angle";



        //  Writing out Excel files.

        // This section are routines to write out excel 2007 files.
        public static Boolean bFileCreated = false;

        /*
         * This function returns the index of a text in the shared string table, adding it when it is not there yet.
         */
        private static int InsertSharedStringItem(String sText, SharedStringTablePart shareStringPart)
        {
            // A part just added with AddNewPart has no table yet, so one is created before the
            // search.
            if (shareStringPart.SharedStringTable == null)
            {
                shareStringPart.SharedStringTable = new SharedStringTable();
            }

            // The index is the item's zero-based position in the table, which is what a
            // shared-string cell stores as its value.
            int nIndex = 0;

            // Linear search with exact, case-sensitive text comparison. With items "Size" and
            // "Fit", looking up "Fit" returns 1, while looking up "fit" appends a third item and
            // returns 2.
            foreach (SharedStringItem item in shareStringPart.SharedStringTable.Elements<SharedStringItem>())
            {
                if (item.InnerText == sText)
                {
                    return nIndex;
                }
                nIndex = nIndex + 1;
            }

            // Not found: nIndex now equals the old item count, which is the index the appended
            // item receives. The table is saved at once so the part holds the new item before the
            // workbook itself is saved.
            shareStringPart.SharedStringTable.AppendChild(new SharedStringItem(new Text(sText)));
            shareStringPart.SharedStringTable.Save();

            return nIndex;
        }

        /*
         * This function returns the cell at the given column and row, creating the row and cell when needed.
         */
        private static Cell InsertCellInWorksheet(String columnName, uint rowIndex, WorksheetPart worksheetPart, Worksheet worksheet, SheetData sheetData)
        {
            // A reference is column letters followed by the row number; column "C" and row 5 give
            // "C5".
            String cellReference = columnName + rowIndex.ToString();
            Row row = null;

            // Rows are matched by RowIndex, not by position. A missing row is appended at the end
            // of SheetData, so rows stay in ascending order only while callers create them with
            // increasing indexes.
            if (sheetData.Elements<Row>().Where(r => r.RowIndex.Value == rowIndex).Count() != 0)
            {
                row = sheetData.Elements<Row>().Where(r => r.RowIndex.Value == rowIndex).First();
            }
            else
            {
                row = new Row() { RowIndex = rowIndex };
                sheetData.Append(row);
            }

            // An existing cell with the same reference is returned as is, so writing a cell twice
            // replaces its value instead of adding a second cell.
            if (row.Elements<Cell>().Where(c => c.CellReference.Value == cellReference).Count() > 0)
            {
                return row.Elements<Cell>().Where(c => c.CellReference.Value == cellReference).First();
            }

            // Cells are kept in order of their reference.
            Cell refCell = null;
            // Finds the first cell whose reference sorts after the new one under a
            // case-insensitive string comparison. With A2 and C2 present, B2 compares greater than
            // A2 and less than C2, so it goes before C2. With no later cell, refCell stays null
            // and InsertBefore puts the new cell at the end of the row.
            foreach (Cell cell in row.Elements())
            {
                if (String.Compare(cell.CellReference.Value, cellReference, true) > 0)
                {
                    refCell = cell;
                    break;
                }
            }

            Cell newCell = new Cell() { CellReference = cellReference };
            row.InsertBefore(newCell, refCell);

            return newCell;
        }

         /*
         * This function is to create the required excel workbook.
         */
        public static void CreateSpreadsheetWorkbook(String sFileName, String sSheetName)
        {

            // SpreadsheetDocument.Create replaces any file already at sFileName. The result has
            // one sheet with SheetId 1 named sSheetName, an empty SheetData and a styles part.
            SpreadsheetDocument spreadsheetDocument = null;
            spreadsheetDocument = SpreadsheetDocument.Create(sFileName, SpreadsheetDocumentType.Workbook, true);

            //// Add a WorkbookPart to the document.
            WorkbookPart workbookpart = spreadsheetDocument.AddWorkbookPart();
            workbookpart.Workbook = new Workbook();
            workbookpart.Workbook.Save();


            //// Add a WorksheetPart to the WorkbookPart.
            WorksheetPart worksheetPart = workbookpart.AddNewPart<WorksheetPart>();
            // The worksheet needs a SheetData child before rows can be added; InsertValue and
            // InsertArray_Column find it with GetFirstChild.
            worksheetPart.Worksheet = new Worksheet(new SheetData());
            workbookpart.Workbook.Save();

            // Add Sheets to the Workbook.
            Sheets sheets = spreadsheetDocument.WorkbookPart.Workbook.AppendChild<Sheets>(new Sheets());

            // Append a new worksheet and associate it with the workbook.
            Sheet sheet = new Sheet()
            {
                Id = spreadsheetDocument.WorkbookPart.
                GetIdOfPart(worksheetPart),
                SheetId = 1,
                Name = sSheetName
            };
            sheets.Append(sheet);


            // The styles part starts as an empty Stylesheet and must exist before AddBasicStyles,
            // which reads it through WorkbookPart.WorkbookStylesPart and fills it in.
            WorkbookStylesPart wbsp = spreadsheetDocument.WorkbookPart.AddNewPart<WorkbookStylesPart>();
            wbsp.Stylesheet = new Stylesheet();
            wbsp.Stylesheet.Save();

            AddBasicStyles(spreadsheetDocument);

            workbookpart.Workbook.Save();

            // Close the document.
            spreadsheetDocument.Close();

        }

        /*
         * This function is to open an existing workbook and write a value to a cell.
         */
        public static void InsertValue(String docName, int nSheet, uint nColumn, int nRow, int nValueType, String sValue, int nValue,
            double dValue)
        {
            // Sheets are chosen by their 1-based position in the workbook's Sheets list, not by
            // name or SheetId; nSheet 4 picks the fourth Sheet element.
            int nSheetIndex = 1;

            // Open the document for editing.
            SpreadsheetDocument spreadSheet = null;

            try
            {
                spreadSheet = SpreadsheetDocument.Open(docName, true);
            } 
            catch (Exception error)
            {

            }

            using (spreadSheet)
            {
                WorkbookPart workbookPart = spreadSheet.WorkbookPart;

                SharedStringTablePart shareStringPart = null;
                int nSharedString = 0;

                // nValueType picks the storage. 0 stores sValue as a shared string, 1 stores
                // nValue, and any other value stores dValue; both numeric cases are typed Number.
                if (nValueType == 0)
                { 
                    // Reuses the workbook's existing shared-string part if it has one, otherwise
                    // adds one. The string's index is settled before the worksheet is looked up.
                    if (workbookPart.GetPartsOfType<SharedStringTablePart>().Count() > 0)
                    {
                        shareStringPart = workbookPart.GetPartsOfType<SharedStringTablePart>().First();
                    }
                    else
                    {
                        shareStringPart = workbookPart.AddNewPart<SharedStringTablePart>();
                    }

                    nSharedString = InsertSharedStringItem(sValue, shareStringPart);
                }




                // Get the relationship ID of the requested worksheet.

                string relationshipId = null;
                WorksheetPart wsp = null;

                foreach (Sheet s in workbookPart.Workbook.GetFirstChild<Sheets>())
                {
                    string sName = s.Name;

                    if (nSheetIndex == nSheet)
                    {
                        relationshipId = s.Id;

                        wsp = (WorksheetPart)workbookPart.GetPartById(relationshipId);

                        break;
                    }
                    nSheetIndex = nSheetIndex + 1;
                }

                Worksheet worksheet = wsp.Worksheet;

                SheetData sheetData = worksheet.GetFirstChild<SheetData>();

                try
                {
                    // nRow -1 means the sheet's last existing row, so the value goes into that row
                    // rather than below it. With only header row 1 present, nRow becomes 1.
                    if (nRow == -1)
                    {
                        Row lastRow = sheetData.Elements<Row>().LastOrDefault();
                        if (lastRow != null)
                        {
                            nRow = (int)lastRow.RowIndex.Value;
                        }
                    }
                } catch (Exception e)
                {

                }

                // The uint column index goes through ColumnNameFromIndex, so column 3 becomes C
                // and the cell reference C plus the row.
                Cell cell = InsertCellInWorksheet(ColumnNameFromIndex(nColumn), (uint)nRow, wsp, worksheet, sheetData);


                if (nValueType == 0)
                { 
                    // Set Cell value.
                    cell.CellValue = new CellValue(nSharedString.ToString());
                    // A shared-string cell holds the table index as text, for example "2" for the
                    // third item, with data type SharedString.
                    cell.DataType = new EnumValue<CellValues>(CellValues.SharedString);
                }
                else
                {
                    if (nValueType == 1)
                    {
                        cell.CellValue = new CellValue(nValue.ToString());
                    }
                    else
                    {
                        cell.CellValue = new CellValue(dValue.ToString());
                    }

                    cell.DataType = new EnumValue<CellValues>(CellValues.Number);

                }


                // Save the new worksheet.
                spreadSheet.WorkbookPart.Workbook.Save();

                // Each call opens, saves and closes the whole file, so writing n cells this way
                // costs n open-and-save cycles.
                spreadSheet.Close();
            }
        }

        /*
         * This function is to open an existing workbook and write a value to a cell.
         */
        public static void InsertValue(String docName, int nSheet, int nColumn, int nRow, int nValueType, String sValue, int nValue,
            double dValue)
        {
            // Same steps as the uint overload. Calls that pass an int column, such as those in
            // CreateFile_From_Scratch and Write_Excel_XLSX, bind here, and the column is cast to
            // uint for ColumnNameFromIndex.
            int nSheetIndex = 1;

            // Open the document for editing.
            SpreadsheetDocument spreadSheet = null;

            try
            {
                spreadSheet = SpreadsheetDocument.Open(docName, true);
            }
            catch (Exception error)
            {
                String sTest = error.Message;

            }

            using (spreadSheet)
            {
                WorkbookPart workbookPart = spreadSheet.WorkbookPart;

                SharedStringTablePart shareStringPart = null;
                int nSharedString = 0;

                if (nValueType == 0)
                {
                    if (workbookPart.GetPartsOfType<SharedStringTablePart>().Count() > 0)
                    {
                        shareStringPart = workbookPart.GetPartsOfType<SharedStringTablePart>().First();
                    }
                    else
                    {
                        shareStringPart = workbookPart.AddNewPart<SharedStringTablePart>();
                    }

                    nSharedString = InsertSharedStringItem(sValue, shareStringPart);
                }




                // Get the relationship ID of the requested worksheet.

                string relationshipId = null;
                WorksheetPart wsp = null;

                foreach (Sheet s in workbookPart.Workbook.GetFirstChild<Sheets>())
                {
                    string sName = s.Name;

                    if (nSheetIndex == nSheet)
                    {
                        relationshipId = s.Id;

                        wsp = (WorksheetPart)workbookPart.GetPartById(relationshipId);

                        break;
                    }
                    nSheetIndex = nSheetIndex + 1;
                }

                Worksheet worksheet = wsp.Worksheet;

                SheetData sheetData = worksheet.GetFirstChild<SheetData>();

                try
                {
                    if (nRow == -1)
                    {
                        Row lastRow = sheetData.Elements<Row>().LastOrDefault();
                        if (lastRow != null)
                        {
                            nRow = (int)lastRow.RowIndex.Value;
                        }
                    }
                }
                catch (Exception e)
                {

                }

                Cell cell = InsertCellInWorksheet(ColumnNameFromIndex((uint)nColumn), (uint)nRow, wsp, worksheet, sheetData);


                if (nValueType == 0)
                {
                    // Set Cell value.
                    cell.CellValue = new CellValue(nSharedString.ToString());
                    cell.DataType = new EnumValue<CellValues>(CellValues.SharedString);
                }
                else
                {
                    if (nValueType == 1)
                    {
                        cell.CellValue = new CellValue(nValue.ToString());
                    }
                    else
                    {
                        cell.CellValue = new CellValue(dValue.ToString());
                    }

                    cell.DataType = new EnumValue<CellValues>(CellValues.Number);

                }


                // Save the new worksheet.
                spreadSheet.WorkbookPart.Workbook.Save();

                spreadSheet.Close();
            }
        }

        /*
         * This function returns the column name when given an index.
         */
        public static String ColumnNameFromIndex(uint columnIndex)
        {
            // Bijective base 26: each step takes (n - 1) mod 26 as the next letter from the right,
            // then divides what remains. For 28, 27 mod 26 = 1 gives B, then (28 - 1) / 26 = 1
            // gives A, so the result is AB. 26 gives Z, and 0 gives an empty string.
            uint dividend = columnIndex;
            String columnName = "";
            uint modulo;

            while (dividend > 0)
            {
                modulo = (dividend - 1) % 26;
                columnName = Convert.ToChar((int)(65 + modulo)).ToString() + columnName;
                // Subtracting modulo before the integer division removes the letter just emitted.
                // For 52, modulo 25 gives Z and (52 - 25) / 26 = 1 gives A, so 52 is AZ.
                dividend = (uint)((dividend - modulo) / 26);
            }

            return columnName;
        }


        /// <summary>
        /// Looks through the installed versions in the registry for one whose install folder
        /// exists. It returns that folder, with a trailing backslash, through strInstallPath.
        /// </summary>
        private static void GetSEInstallationLocation(ref string strInstallPath)
        {
            string strPreferencePath = "";
            strInstallPath = "";
            ArrayList aVersions = new ArrayList();


            // A null key is treated as missing. Subkey names are collected with a leading "version
            // " removed, checked case-insensitively, so the bare version text can be sorted.
            Microsoft.Win32.RegistryKey regProgramsKey = RegistryHelpers.GetRegistryKey("SOFTWARE\\Unigraphics Solutions\\Solid Edge");
            if (regProgramsKey != null)
            {
                var subKeys = regProgramsKey.GetSubKeyNames();

                string sPrefix = "version ";
                foreach (string sVersion in subKeys)
                {
                    string sTemp = sVersion;
                    if (sTemp.ToLower().StartsWith(sPrefix))
                    {
                        sTemp = sVersion.Substring(sPrefix.Length);
                    }

                    aVersions.Add(sTemp);
                }
                // Sorted as strings and then reversed, so the name that sorts last as text is
                // tried first.
                aVersions.Sort();
                aVersions.Reverse();

                regProgramsKey.Close();
            }

            if (aVersions.Count > 0)
            {
                foreach (string sVersion in aVersions)
                {
                    strInstallPath = "";

                    // Each version is looked up under the native key and, when that key is
                    // missing, under Wow6432Node, where the 32-bit view of the registry lives. A
                    // missing value reads as an empty string.
                    Microsoft.Win32.RegistryKey Regkey = RegistryHelpers.GetRegistryKey("SOFTWARE\\Unigraphics Solutions\\Solid Edge\\Version ###\\CurrentVersion".Replace("###", sVersion));
                    if (Regkey != null)
                    {
                        strInstallPath = Regkey.GetValue("InstallPath") != null ? Regkey.GetValue("InstallPath").ToString() : "";
                        strPreferencePath = Regkey.GetValue("PreferencesPath") != null ? Regkey.GetValue("PreferencesPath").ToString() : "";
                    }
                    else
                    {
                        Regkey = RegistryHelpers.GetRegistryKey("SOFTWARE\\Wow6432Node\\Unigraphics Solutions\\Solid Edge\\Version ###\\CurrentVersion".Replace("###", sVersion));
                        if (Regkey != null)
                        {
                            strInstallPath = Regkey.GetValue("InstallPath") != null ? Regkey.GetValue("InstallPath").ToString() : "";
                            strPreferencePath = Regkey.GetValue("PreferencesPath") != null ? Regkey.GetValue("PreferencesPath").ToString() : "";
                        }
                    }

                    if (Regkey != null)
                    { Regkey.Close(); }


                    // When no install path is registered but the preference path lies on the R: drive,
                    // the 64 bit program folder on that drive is used.
                    if (strInstallPath.Length <= 0) // Does not find from registry.
                    {
                        if (strPreferencePath.Length > 0) // Has valid preference path.
                        {
                            string sMappedDrivePath = @"r:\";
                            System.StringComparison Scmt = System.StringComparison.CurrentCultureIgnoreCase;

                            if (strPreferencePath.StartsWith(sMappedDrivePath, Scmt))
                            {
                                strInstallPath = @"r:\program64\";
                            }
                        }
                    }

                    // Only an existing folder ends the loop. A trailing backslash is added if
                    // absent, which getCustomPath's parent steps rely on. If no folder exists,
                    // strInstallPath keeps the last version's value, which may be non-empty.
                    if (System.IO.Directory.Exists(strInstallPath))
                    {
                        if (strInstallPath.EndsWith("\\"))
                        {
                            break;
                        }
                        else
                        {
                            strInstallPath = strInstallPath + @"\";
                            break;
                        }
                    }

                }
            }

        }



        /// <summary>
        /// Builds the template path from the install folder. For a path with a trailing separator,
        /// the first GetParent only drops that separator and the second goes up one level. So
        /// &lt;root&gt;\Program\ gives &lt;root&gt;, and then
        /// &lt;root&gt;\Custom\HoleDatabaseConverter\bin\Holes.xlsx.
        /// </summary>
        private static void getCustomPath()
        {

            string strInstallPath = String.Empty;

            GetSEInstallationLocation(ref strInstallPath);

            // An empty install path leaves customPath unchanged. LocationOfExecutable then gets
            // false from File.Exists for a null path, so no template is used.
            if (strInstallPath.Length > 0)
            {
                customPath = System.IO.Directory.GetParent(strInstallPath).FullName;
                customPath = System.IO.Directory.GetParent(customPath).FullName;
                if (!customPath.EndsWith(@"\"))
                {
                    customPath = customPath + @"\Custom\HoleDatabaseConverter\bin\Holes.xlsx";
                }
                else
                {
                    customPath = customPath + @"Custom\HoleDatabaseConverter\bin\Holes.xlsx";
                }
            }

        }

        /// <summary>
        /// Clears only the given flag bits and keeps the rest; ReadOnly|Archive with ReadOnly
        /// removed leaves Archive.
        /// </summary>
        private static FileAttributes RemoveAttribute(FileAttributes attributes, FileAttributes attributesToRemove)
        {
            return attributes & ~attributesToRemove;
        }

        /// <summary>
        /// Copies the template workbook to sFileName by way of a Temp folder next to the template.
        /// Write_Excel_XLSX only calls this when bHoleTemplate_Found is set, which requires
        /// File.Exists(customPath), so customPath is not null here.
        /// </summary>
        private static void CreateFile_From_Template(ref string sFileName, ref Boolean bFailed, ref String sMsg)
        {
            FileInfo file = null;

            String sCopy_To_File = null;
            String sCopy_From_File = null;
            String sNew_File_Path = null;

            // sCopy_From_File is customPath with its final \Holes.xlsx removed, which is the
            // template's folder: ...\bin\Holes.xlsx gives ...\bin.
            sCopy_To_File = "\\Holes.xlsx";
            int nPos1 = customPath.LastIndexOf(sCopy_To_File);

            sCopy_From_File = customPath.Remove(nPos1, sCopy_To_File.Length);

            try
            {
                if (File.Exists(customPath))
                {
                    if ((!System.IO.Directory.Exists(sCopy_From_File + @"\Temp")))
                    {
                        System.IO.Directory.CreateDirectory(sCopy_From_File + @"\Temp");
                    }
                    file = new FileInfo(sFileName);
                    sNew_File_Path = sCopy_From_File + @"\Temp\Holes.xlsx";
                    // One copy and two moves: the copy lands as Temp\Holes.xlsx, is renamed inside
                    // Temp to the target's file name, and is then moved to sFileName. File.Copy
                    // and File.Move here do not overwrite, so a leftover Temp\Holes.xlsx or an
                    // existing target throws; the catch reports that through bFailed and sMsg.
                    File.Copy(customPath, sNew_File_Path);
                    File.Move(sNew_File_Path, sCopy_From_File + @"\Temp\" + file.Name);
                    File.Move(sCopy_From_File + @"\Temp\" + file.Name, sFileName);

                    bFileCreated = true;

                    // The copy keeps the template's attributes. Clearing ReadOnly lets the later
                    // open-for-edit calls write to the file.
                    FileAttributes attributes = File.GetAttributes(sFileName);
                    if ((attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                    {
                        attributes = RemoveAttribute(attributes, FileAttributes.ReadOnly);
                        File.SetAttributes(sFileName, attributes);
                    }

                }
                else
                {
                    // The template is gone since LocationOfExecutable checked it; the caller sees
                    // bFailed with sMsg unchanged.
                    bFailed = true;

                }

            }
            catch (Exception e)
            {
                bFailed = true;
                sMsg = e.Message;
            }

        }


        /*
         * Some basic style.
         */
        public static bool AddBasicStyles(SpreadsheetDocument spreadsheet)
        {
            // Children go in at fixed positions 0 to 5 so the stylesheet follows the schema order:
            // numFmts, fonts, fills, borders, cellStyleXfs, cellXfs. Each collection gets a single
            // entry at index 0, and a cell with StyleIndex 0 reaches those entries through
            // CellFormats.
            try
            {
                // Get the Stylesheet
                Stylesheet ss = spreadsheet.WorkbookPart.WorkbookStylesPart.Stylesheet;

                // Custom number format ids start at 164 in SpreadsheetML. This one shows two
                // decimals with thousand grouping and the current UI culture's currency symbol.
                // The single CellFormat below uses NumberFormatId 0, not 164.
                ss.InsertAt<NumberingFormats>(new NumberingFormats(), 0);
                ss.GetFirstChild<NumberingFormats>().InsertAt<NumberingFormat>(
                    new NumberingFormat()
                    {
                        NumberFormatId = (UInt32Value)(uint)164,
                        FormatCode = (StringValue)(@"#,##0.00\ """ + System.Globalization.CultureInfo.CurrentUICulture.NumberFormat.CurrencySymbol + "\"")
                    }, 0);

                // Zero index font: 'Calibri' size 11.
                ss.InsertAt<Fonts>(new Fonts(), 1);
                ss.GetFirstChild<Fonts>().InsertAt<Font>(new Font()
                {
                    FontSize = new FontSize() { Val = 11 },
                    FontName = new FontName() { Val = @"Calibri" }
                }, 0);

                ss.InsertAt<Fills>(new Fills(), 2);
                Fills fills = ss.GetFirstChild<Fills>();
                // A single fill with pattern None is the only fill entry.
                fills.InsertAt<Fill>(new Fill() { PatternFill = new PatternFill() { PatternType = new EnumValue<PatternValues>() { Value = PatternValues.None } } }, 0);

                ss.InsertAt<Borders>(new Borders(), 3);
                ss.GetFirstChild<Borders>().InsertAt<Border>(new Border()
                {
                    LeftBorder = new LeftBorder(),
                    RightBorder = new RightBorder(),
                    TopBorder = new TopBorder(),
                    BottomBorder = new BottomBorder(),
                    DiagonalBorder = new DiagonalBorder()
                }, 0);


                ss.InsertAt<CellStyleFormats>(new CellStyleFormats(), 4);
                ss.GetFirstChild<CellStyleFormats>().InsertAt<CellFormat>(new CellFormat()
                {
                    NumberFormatId = (UInt32Value)0U,
                    FontId = (UInt32Value)0U,
                    FillId = (UInt32Value)0U,
                    BorderId = (UInt32Value)0U,
                }, 0);

                ss.InsertAt<CellFormats>(new CellFormats(), 5);
                ss.GetFirstChild<CellFormats>().InsertAt<CellFormat>(new CellFormat()
                {
                    FormatId = (UInt32Value)0U,
                    NumberFormatId = (UInt32Value)0U,
                }, 0);

                ss.Save();
            }
            catch (Exception)
            {
                // Both paths return true, so CreateSpreadsheetWorkbook, which ignores the result,
                // cannot tell whether the styles were written.
                return true;
            }

            return true;
        }

        /// <summary>
        /// Appends an empty worksheet named sSheetName after the existing ones. Its position in
        /// Sheets is what InsertValue's nSheet counts. Any failure is caught here, leaving the
        /// workbook without that sheet and the caller uninformed.
        /// </summary>
        public static void Add_Sheet_To_Workbook(String sFileName, String sSheetName)
        {

            try
            {
                // Open the document for editing.
                SpreadsheetDocument spreadSheet = SpreadsheetDocument.Open(sFileName, true);

                using (spreadSheet)
                {
                    WorkbookPart workbookPart = spreadSheet.WorkbookPart;

                    // Add a WorksheetPart to the WorkbookPart.
                    WorksheetPart worksheetPart = workbookPart.AddNewPart<WorksheetPart>();
                    worksheetPart.Worksheet = new Worksheet(new SheetData());

                    Sheets sheets = spreadSheet.WorkbookPart.
                    Workbook.GetFirstChild<Sheets>();
                    string relationshipId = spreadSheet.WorkbookPart.GetIdOfPart(worksheetPart);

                    // Get a unique ID for the new sheet.
                    uint sheetId = 1;
                    // The new SheetId is one more than the largest existing one. After Instruction
                    // (1) and Units (2), the next sheet gets 3; an empty Sheets list starts at 1.
                    if (sheets.Elements<Sheet>().Count() > 0)
                    {
                        sheetId =
                            sheets.Elements<Sheet>().Max(s => s.SheetId.Value) + 1;
                    }

                    String sheetName = sSheetName;

                    // Append the new worksheet and associate it with the workbook.
                    Sheet sheet = new Sheet()
                    {
                        Id = relationshipId,
                        SheetId = sheetId,
                        Name = sheetName
                    };

                    sheets.Append(sheet);

                    // Save the new worksheet.
                    spreadSheet.WorkbookPart.Workbook.Save();

                    spreadSheet.Close();
                }
            }
            catch (Exception)
            {

            }

            return;
        }


        /*
         * This function is to create workbook from scratch.
         */
        private static void CreateFile_From_Scratch(String sFileName, ref Boolean bFailed, ref String sMsg)
        {
            // nValueType stays 0 throughout, so every header cell is written as a shared string.
            int nSheet = 1;
            int nColumn = 1;
            int nRow = 1;
            String sValue = "";

            int nValueType = 0;

            String sHeadder = null;

            String[] aHeadder = null;

            if (!File.Exists(sFileName))  // If hole database does not exist then create one.
            {
                try
                {
                    // The order of sheets fixes the positions used everywhere else: 1 Instruction,
                    // 2 Units, 3 Simple, 4 Threaded, 5 Counterbore, 6 Countersink.
                    // TemplateFile_Format_Correct accepts a template only with the same count of
                    // six.
                    CreateSpreadsheetWorkbook(sFileName, "Instruction");

                    // Add additional sheets to the document.
                    Add_Sheet_To_Workbook(sFileName, "Units");
                    Add_Sheet_To_Workbook(sFileName, "Simple"); 
                    Add_Sheet_To_Workbook(sFileName, "Threaded"); 
                    Add_Sheet_To_Workbook(sFileName, "Counterbore");
                    Add_Sheet_To_Workbook(sFileName, "Countersink");

                    // Now write out the headder to the simple excel sheet.
                    sHeadder = sSimple_Header;
                    // Headers are split on commas, one name per column from A1 along row 1. Simple
                    // gets 10 columns, Threaded 22, Counterbore 14 and Countersink 13. The Units
                    // sheet gets no header.
                    aHeadder = sHeadder.Split(',');
                    nSheet = 3;
                    nRow = 1;
                    // Write out the header to the spread sheet.
                    for (int i = 1; i <= aHeadder.Length; i++)
                    {
                        nColumn = i;
                        sValue = aHeadder[i - 1];
                        // Each InsertValue call opens, saves and closes the file, so building all
                        // headers takes 59 open-and-save cycles.
                        InsertValue(sFileName, nSheet, nColumn, nRow, nValueType, sValue, 0, 0);
                    }



                    // Now write out the headder to the threaded excel sheet.
                    sHeadder = sThreaded_Header;
                    aHeadder = sHeadder.Split(',');
                    nSheet = (int)SheetName.Threaded;
                    nRow = 1;
                    // Write out the header to the spread sheet.
                    for (int i = 1; i <= aHeadder.Length; i++)
                    {
                        nColumn = i;
                        sValue = aHeadder[i - 1];
                        InsertValue(sFileName, nSheet, nColumn, nRow, nValueType, sValue, 0, 0);
                    }




                    // Now write out the headder to the counterbore excel sheet.
                    sHeadder = sCounterbore;
                    aHeadder = sHeadder.Split(',');
                    nSheet = 5;
                    nRow = 1;
                    // Write out the header to the spread sheet.
                    for (int i = 1; i <= aHeadder.Length; i++)
                    {
                        nColumn = i;
                        sValue = aHeadder[i - 1];
                        InsertValue(sFileName, nSheet, nColumn, nRow, nValueType, sValue, 0, 0);
                    }


                    // Now write out the headder to the countersink excel sheet.
                    sHeadder = sCountersink;
                    aHeadder = sHeadder.Split(',');
                    nSheet = 6;
                    nRow = 1;
                    // Write out the header to the spread sheet.
                    for (int i = 1; i <= aHeadder.Length; i++)
                    {
                        nColumn = i;
                        sValue = aHeadder[i - 1];
                        InsertValue(sFileName, nSheet, nColumn, nRow, nValueType, sValue, 0, 0);
                    }




                }
                catch (Exception Err)
                {
                    // Only exceptions that escape the helpers arrive here; Add_Sheet_To_Workbook
                    // catches its own.
                    bFailed = true;
                    sMsg = ((Exception)(Err)).Message;
                }

            }
        }

        /*
         * This function is to write the same value into a number of cells of a column.
         */
        public static void InsertValue_Column(String docName, int nSheet, int nColumn, int nValueType, object oValue, int nCount, ref int nInitalRow)
        {
            // Writes oValue into nCount consecutive cells of one column within a single
            // open-and-save cycle.
            int i = 0;
            int nRow = 0;
            int nSheetIndex = 1;

            // Open the document for editing.
            SpreadsheetDocument spreadSheet = null;

            try
            {
                spreadSheet = SpreadsheetDocument.Open(docName, true);
            }
            catch (Exception)
            {
                i = 0;
            }

            using (spreadSheet)
            {
                SharedStringTablePart shareStringPart = null;
                int nSharedString = 0;

                WorkbookPart workbookPart = spreadSheet.WorkbookPart;
                WorksheetPart wsp = null;

                foreach (Sheet s in workbookPart.Workbook.GetFirstChild<Sheets>())
                {
                    if (nSheetIndex == nSheet)
                    {
                        wsp = (WorksheetPart)workbookPart.GetPartById(s.Id);
                        break;
                    }
                    nSheetIndex = nSheetIndex + 1;
                }

                Worksheet worksheet = wsp.Worksheet;

                SheetData sheetData = worksheet.GetFirstChild<SheetData>();

                String sColumnName = ColumnNameFromIndex((uint)nColumn);

                if (nValueType == 0)
                {
                    if (workbookPart.GetPartsOfType<SharedStringTablePart>().Count() > 0)
                    {
                        shareStringPart = workbookPart.GetPartsOfType<SharedStringTablePart>().First();
                    }
                    else
                    {
                        shareStringPart = workbookPart.AddNewPart<SharedStringTablePart>();
                    }
                }

                // nCount 0 or less writes nothing but still saves and closes the file.
                for (i = 0; i <= nCount - 1; i++)
                {
                    if (nValueType == 0)
                    {
                        nSharedString = InsertSharedStringItem(oValue.ToString(), shareStringPart);
                    }

                    try
                    {
                        // nInitalRow -1 means: start just below the sheet's last row, or at row 2
                        // on an empty sheet, and write that row back through ref so later columns
                        // line up. Otherwise the first value goes to nInitalRow and each further
                        // one to the next row. With a last row of 7 and nCount 3, rows 8, 9 and 10
                        // are written and nInitalRow becomes 8.
                        if (nInitalRow == -1)
                        {
                            // Start below the last used row.
                            Row lastRow = sheetData.Elements<Row>().LastOrDefault();
                            if (lastRow == null)
                            {
                                nInitalRow = i + 2;
                            }
                            else
                            {
                                nInitalRow = (int)lastRow.RowIndex.Value + 1;
                            }
                            nRow = nInitalRow;
                        }
                        else if (nRow == 0)
                        {
                            nRow = nInitalRow;
                        }
                        else
                        {
                            nRow = nRow + 1;
                        }
                    }
                    catch (Exception)
                    {
                    }

                    Cell cell = InsertCellInWorksheet(sColumnName, (uint)nRow, wsp, worksheet, sheetData);

                    // Type 0 writes a shared-string index with StyleIndex 0, and type 1 writes a
                    // number with StyleIndex 1. Any other type leaves the cell created but empty.
                    if (nValueType == 0)
                    {
                        cell.StyleIndex = (UInt32Value)0U;
                        cell.CellValue = new CellValue(nSharedString.ToString());
                        cell.DataType = new EnumValue<CellValues>(CellValues.SharedString);
                    }
                    else if (nValueType == 1)
                    {
                        cell.DataType = new EnumValue<CellValues>(CellValues.Number);
                        cell.StyleIndex = (UInt32Value)1U;
                        // DoubleValue's InnerText uses the XML number format, so the stored text
                        // has a decimal point whatever the machine's culture.
                        cell.CellValue = new CellValue(DoubleValue.FromDouble(Convert.ToDouble(oValue)).InnerText);
                    }
                }

                // Save the new worksheet.
                spreadSheet.WorkbookPart.Workbook.Save();

                spreadSheet.Close();
            }
        }

        /*
         * This function is to write out an array to an excel column.
         */
        public static void InsertArray_Column(String docName, int nSheet, int nColumn, int nValueType, ArrayList aValues, ref int nInitalRow)
        {
            // Writes each element of aValues into successive rows of one column within a single
            // open-and-save cycle. An empty list still opens and saves the file.
            int i = 0;
            int nRow = 0;
            int nSheetIndex = 1;

            // Open the document for editing.
            SpreadsheetDocument spreadSheet = null;

            try
            {
                spreadSheet = SpreadsheetDocument.Open(docName, true);
            }
            catch (Exception)
            {
            }

            using (spreadSheet)
            {
                SharedStringTablePart shareStringPart = null;
                int nSharedString = 0;

                WorkbookPart workbookPart = spreadSheet.WorkbookPart;
                WorksheetPart wsp = null;

                foreach (Sheet s in workbookPart.Workbook.GetFirstChild<Sheets>())
                {
                    if (nSheetIndex == nSheet)
                    {
                        wsp = (WorksheetPart)workbookPart.GetPartById(s.Id);
                        break;
                    }
                    nSheetIndex = nSheetIndex + 1;
                }

                Worksheet worksheet = wsp.Worksheet;

                SheetData sheetData = worksheet.GetFirstChild<SheetData>();

                // The column letter is computed once, since all values of this call go into the
                // same column.
                String sColumnName = ColumnNameFromIndex((uint)nColumn);

                if (nValueType == 0)
                {
                    if (workbookPart.GetPartsOfType<SharedStringTablePart>().Count() > 0)
                    {
                        shareStringPart = workbookPart.GetPartsOfType<SharedStringTablePart>().First();
                    }
                    else
                    {
                        shareStringPart = workbookPart.AddNewPart<SharedStringTablePart>();
                    }
                }

                for (i = 0; i <= aValues.Count - 1; i++)
                {
                    if (nValueType == 0)
                    {
                        // The shared-string index is looked up, or added, per element, so repeated
                        // texts share a single table entry.
                        nSharedString = InsertSharedStringItem(aValues[i].ToString(), shareStringPart);
                    }

                    try
                    {
                        // A sheet holding only its header row gives nInitalRow 2, so four values
                        // go to rows 2 to 5. The next column, passed the same ref variable, starts
                        // again at row 2.
                        if (nInitalRow == -1)
                        {
                            // Start below the last used row.
                            Row lastRow = sheetData.Elements<Row>().LastOrDefault();
                            if (lastRow == null)
                            {
                                // i is always 0 here, because nInitalRow is set on the first pass.
                                // An empty sheet therefore starts at row 2, leaving row 1 for a
                                // header.
                                nInitalRow = i + 2;
                            }
                            else
                            {
                                nInitalRow = (int)lastRow.RowIndex.Value + 1;
                            }
                            nRow = nInitalRow;
                        }
                        else if (nRow == 0)
                        {
                            nRow = nInitalRow;
                        }
                        else
                        {
                            nRow = nRow + 1;
                        }
                    }
                    catch (Exception)
                    {
                    }

                    Cell cell = InsertCellInWorksheet(sColumnName, (uint)nRow, wsp, worksheet, sheetData);

                    if (nValueType == 0)
                    {
                        cell.StyleIndex = (UInt32Value)0U;
                        cell.CellValue = new CellValue(nSharedString.ToString());
                        cell.DataType = new EnumValue<CellValues>(CellValues.SharedString);
                    }
                    else
                    {
                        double dValue;
                        // Type 1 text is parsed with the invariant culture, and NumberStyles.Any
                        // accepts signs, thousand separators and exponents, so "1,000.5" gives
                        // 1000.5. Elements must be strings or null for the cast. Text that does
                        // not parse, such as "", leaves the cell created without a value, and the
                        // row still advances.
                        if (nValueType == 1 && Double.TryParse((string)aValues[i], NumberStyles.Any, CultureInfo.InvariantCulture, out dValue))
                        {
                            cell.CellValue = new CellValue(DoubleValue.FromDouble(dValue).InnerText);
                            cell.DataType = new EnumValue<CellValues>(CellValues.Number);
                        }
                    }
                }

                // Save the new worksheet.
                spreadSheet.WorkbookPart.Workbook.Save();

                spreadSheet.Close();
            }
        }

        /*
        * This function is to write out the column arrays to a sheet of the excel file.
        */
        private static void Write_Excel_XLSX(int nSheet, string sUnit, ArrayList aColumn1, ArrayList aColumn2, ArrayList aColumn3,
            ArrayList aColumn4, ArrayList aColumn5, ArrayList aColumn7,
            ArrayList aColumn8, ArrayList aColumn9, ArrayList aColumn10, ArrayList aColumn11, ArrayList aColumn12,
            ArrayList aColumn13, ArrayList aColumn14, ArrayList aColumn15, ArrayList aColumn16, ref string sFileName, int nSheetName,
            ref Boolean bInchFile, ref Boolean bMetricFile, ref string sMsg)
        {
            // If the output file cannot be created, this returns early with sMsg set. Otherwise an
            // exception in any column is stored in sMsg, the last one winning, and the remaining
            // columns are still written. The caller treats a non-null sMsg as failure.
            Boolean bFailed = false;

            // These record which unit branch ran; the matching ref flag is only set at the very
            // end, after the columns are written.
            Boolean bInch_validated = false;
            Boolean bMetric_validated = false;

            int nColumnIndex = 1;
            int nRowIndex = 1;

            String sValue = "";
            int nValueType = 0;

            // sUnit chooses the flag that guards creation. While the flag is false, the file is
            // created from the template when one was found and otherwise from scratch. A unit
            // other than mm or inch creates nothing and sets no flag.
            if (sUnit.ToLower() == "mm")
            {
                if (!bMetricFile)
                {
                    // The path is printed once per process per unit, because the static output
                    // flag is never cleared here.
                    if (metricFileFlagOutput == 0)
                    {
                        Console.WriteLine("Migrated file path: {0}", sFileName);
                        metricFileFlagOutput = 1;
                    }
                    if (bHoleTemplate_Found)
                    {
                        CreateFile_From_Template(ref sFileName, ref bFailed, ref sMsg);
                        if (bFailed == true)
                        {
                            sMsg = "Problem trying to create database file template.  " + sMsg;
                            // Returning here leaves bMetricFile false, so the next call for this
                            // unit tries to create the file again.
                            return;

                        }
                    }
                    else
                    {
                        CreateFile_From_Scratch(sFileName, ref bFailed, ref sMsg);
                        if (bFailed == true)
                        {
                            sMsg = "Problem trying to create database file from scratch.  " + sMsg;
                            return;

                        }
                    }
                }
                bMetric_validated = true;
            }
            else if (sUnit.ToLower() == "inch")
            {
                if (!bInchFile)
                {
                    if (inchFileFlagOutput == 0)
                    {
                        Console.WriteLine("Migrated file path : {0}", sFileName);
                        inchFileFlagOutput = 1;
                    }
                    if (bHoleTemplate_Found)
                    {
                        CreateFile_From_Template(ref sFileName, ref bFailed, ref sMsg);
                        if (bFailed == true)
                        {
                            sMsg = "Problem trying to create database file template.  " + sMsg;
                            return;

                        }
                    }
                    else
                    {
                        CreateFile_From_Scratch(sFileName, ref bFailed, ref sMsg);
                        if (bFailed == true)
                        {
                            sMsg = "Problem trying to create database file from scratch.  " + sMsg;
                            return;

                        }
                    }

                }
                bInch_validated = true;

            }

            // Reset the column and row index to 1.
            nColumnIndex = 1;
            nRowIndex = 1;

            try
            {
                // Write out the unit to A1 of the units sheet.
                sValue = "mm";

                {
                    // A1 of sheet 2, the Units sheet in the fixed sheet order, receives the text
                    // "mm" on each call.
                    InsertValue(sFileName, 2, nColumnIndex, nRowIndex, nValueType, sValue, 0, 0);
                }
            }
            catch (Exception Err)
            {
            }

            try
            {
                // The first column decides the starting row below the existing data.
                int InitialRow = -1;

                //  Write out column A
                try
                {
                    // An empty list skips its column. Every written column starts at the row fixed
                    // by the first one written, so the lists must have equal length for each row
                    // to hold entries of the same record.
                    if (aColumn1.Count > 0)
                    {
                        nColumnIndex = 1;
                        int nvalueType = 0;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn1, ref InitialRow);
                    }
                }
                catch (Exception err)
                {
                    sMsg = err.Message;
                }

                //  Write out column B
                try
                {
                    if (aColumn2.Count > 0)
                    {
                        nColumnIndex = 2;
                        int nvalueType = 0;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn2, ref InitialRow);
                    }
                }
                catch (Exception err)
                { sMsg = err.Message; }

                //  Write out column C
                try
                {
                    if (aColumn3.Count > 0)
                    {
                        nColumnIndex = 3;
                        int nvalueType = 0;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn3, ref InitialRow);
                    }
                }
                catch (Exception erro)
                {
                    sMsg = erro.Message;
                }

                //  Write out column D - numbers on the simple sheet, text otherwise.
                try
                {
                    if (aColumn4.Count > 0)
                    {
                        nColumnIndex = 4;
                        int nvalueType = 0;

                        // Sheet 3 is the Simple sheet, whose fourth column, Hole Diameter, is
                        // numeric. On other sheets column D holds text, such as the thread size on
                        // the Threaded sheet.
                        if (nSheet == 3)
                        {
                            nvalueType = 1;
                        }

                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn4, ref InitialRow);
                    }
                }
                catch (Exception err)
                {
                    sMsg = err.Message;
                }

                //  Write out column E and remember the diameters per unit.
                try
                {
                    if (aColumn5.Count > 0)
                    {
                        nColumnIndex = 5;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn5, ref InitialRow);

                        // Column E values are also collected per unit without duplicates, compared
                        // through Contains and thus the element's Equals.
                        for (int i = 0; i <= aColumn5.Count - 1; i++)
                        {
                            if (sUnit.ToLower() == "mm")
                            {
                                if (!aMetricSimpleDia.Contains(aColumn5[i]))
                                {
                                    aMetricSimpleDia.Add(aColumn5[i]);
                                }
                            }
                            else if (sUnit.ToLower() == "inch")
                            {
                                if (!aStandardSimpleDia.Contains(aColumn5[i]))
                                {
                                    aStandardSimpleDia.Add(aColumn5[i]);
                                }
                            }
                        }
                    }
                }
                catch (Exception err)
                {
                    Console.WriteLine(err.Message);
                    sMsg = err.Message;
                }

                // No sixth column list exists, so column F, Tap Drill Diameter on the Threaded
                // header, is not written by this method.
                try
                {
                    if (aColumn7.Count > 0)
                    {
                        nColumnIndex = 7;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn7, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn8.Count > 0)
                    {
                        nColumnIndex = 8;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn8, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn9.Count > 0)
                    {
                        nColumnIndex = 9;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn9, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn10.Count > 0)
                    {
                        nColumnIndex = 10;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn10, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn11.Count > 0)
                    {
                        nColumnIndex = 11;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn11, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn12.Count > 0)
                    {
                        nColumnIndex = 12;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn12, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn13.Count > 0)
                    {
                        nColumnIndex = 13;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn13, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn14.Count > 0)
                    {
                        nColumnIndex = 14;
                        // Columns N and O hold text, so they go in as shared strings.
                        int nvalueType = 0;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn14, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                try
                {
                    if (aColumn15.Count > 0)
                    {
                        nColumnIndex = 15;
                        int nvalueType = 0;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn15, ref InitialRow);
                    }
                }
                catch (Exception Err)
                {
                    sMsg = Err.Message;
                }

                // The pitch goes to the last column of the sheet.
                try
                {
                    if (aColumn16.Count > 0)
                    {
                        // 22 is column V, the Pitch column that ends the Threaded header.
                        nColumnIndex = 22;
                        int nvalueType = 1;
                        InsertArray_Column(sFileName, nSheet, nColumnIndex, nvalueType, aColumn16, ref InitialRow);
                    }
                }
                catch (Exception err)
                {
                    sMsg = err.Message;
                }


            }
            catch (Exception Err)
            {
            }

            // Clean up resouces.
            CleanupObjects();


            // Signal which units have been written out.
            if (bInch_validated)
            {
                // A set flag marks this unit's file as made, so the table's second call writes
                // into that file instead of creating it.
                bInchFile = true;
            }
            else if (bMetric_validated)
            {
                bMetricFile = true;
            }
        }

        public static void CleanupObjects()
        {
            // Clean up resouces.
            try
            {
                // Two collect-and-wait rounds: objects freed only after their finalizers ran in
                // the first round are collected by the second.
                GC.Collect(GC.MaxGeneration);
                GC.WaitForPendingFinalizers();
                GC.Collect(GC.MaxGeneration);
                GC.WaitForPendingFinalizers();

            }
            catch (Exception Err)
            {
            }
        }

        /*
         * This function is to write out data to an excel file.
         */
        private static void Write_Out_File_Data(ref object[] aData, ref Boolean bFailure, ref string outDirPath, ref string excelFileName)
        {

            // Carries error text back from Write_Excel_XLSX; a non-null value marks the table as
            // failed in the log.
            string asMsg = null;

            // Parallel lists with one entry per thread record. Entries at the same index in each
            // list belong to the same record and end up in the same row.
            ArrayList aColumn1 = new ArrayList();
            ArrayList aColumn3 = new ArrayList();
            ArrayList aColumn4 = new ArrayList();
            ArrayList aColumn5 = new ArrayList();
            ArrayList aColumn6 = new ArrayList();
            ArrayList aColumn7 = new ArrayList();
            ArrayList aColumn8 = new ArrayList();
            ArrayList aColumn9 = new ArrayList();
            ArrayList aColumn10 = new ArrayList();
            ArrayList aColumn11 = new ArrayList();
            ArrayList aColumn12 = new ArrayList();
            ArrayList aColumn13 = new ArrayList();
            ArrayList aColumn14 = new ArrayList();
            ArrayList aColumn15 = new ArrayList();
            ArrayList aColumn16 = new ArrayList();

            // Stays empty; used for the columns that are not written.
            aColumn13.Clear();


            // Major and minor diameters of the records seen so far, used to warn when different
            // thread names of one family share a diameter.
            List<CreoThread> vecMajorDiameter = new List<CreoThread>();
            List<CreoThread> vecMinorDiameter = new List<CreoThread>();

            string diameter = null;
            bool bSimpleExtern = true;
            bool bIsTapper = false;
            bool bInchMachining = false;


            string lowerString = "";
            // The two machining tables use their own row layout; lowerString keeps the lower-cased
            // name for the checks below.
            if ((lowerString = standardName.ToLower()) == "machining_inch" || lowerString == "machining_metric")
            {
                bInchMachining = true;
            }


            // GetFullPath appends a fixed file name to outDirPath. An existing output is not
            // overwritten: the method prints a message and returns without adding to either log
            // list.
            string sFullPathFilename = GetFullPath(outDirPath, standardName);
            if (File.Exists(sFullPathFilename))
            {
                asMsg = sFullPathFilename + ": File already exists.";
                Console.WriteLine(asMsg);
                return;
            }

            #region "Packing Excel from Creo Thread data"
            for (int i = 0; i < aData.Length; ++i)
            {
                diameter = aData[i].ToString().Trim();

                // Each of the six recognized names sets sUnit to mm, so all of them share the
                // metric file flag. Any other name leaves sUnit at its previous value.
                if (lowerString == "ansi")
                {
                    sUnit = "mm";
                }
                if (lowerString == "din")
                {
                    sUnit = "mm";
                }
                if (lowerString == "british")
                {
                    sUnit = "mm";
                }

                if (lowerString == "metric")
                {
                    sUnit = "mm";
                }
                if (lowerString == "machining_inch")
                {
                    sUnit = "mm";
                }
                if (lowerString == "machining_metric")
                {
                    sUnit = "mm";
                }

                // aData mixes string markers with object[] records. A record's ToString is its
                // type name, so only the marker strings StartTapered and EndTapered, in any case,
                // match here. They switch the following records between the tapered and straight
                // layouts and produce no row.
                if (diameter.ToLower() == "starttapered")
                {
                    bIsTapper = true;
                    bSimpleExtern = false;
                    continue;
                }
                else if (diameter.ToLower() == "endtapered")
                {
                    bIsTapper = false;
                    bSimpleExtern = true;
                    continue;

                }
                // As the code uses them: [0] is the thread family, [1] the size text, [2] the
                // major diameter and [3] the minor diameter. The last element is the pitch;
                // machining records end with pitch and then threads per inch.
                object[] objects = (object[])aData[i];
                try
                {
                    // Machining rows are always type 1, Standard Thread. The family gets the pitch
                    // or threads per inch appended, and Trapezoid and Saw sizes are rebuilt from
                    // diameter and pitch.
                    if (bInchMachining)
                    {
                        #region "Writing Machining Inch/Metric data in CED excel as;"
                        aColumn6.Add("Nominal Thread dia.");
                        aColumn7.Add("Exact");
                        aColumn8.Add(objects[2]);
                        aColumn9.Add(objects[2]);
                        aColumn3.Add("Standard Thread");
                        aColumn1.Add("1");
                        double pitch = ParseDouble((string)objects[objects.Length - 2]);
                        string thSize = (string)objects[1];
                        // Strips surrounding double quotes, then turns each backslash-quote pair
                        // into a plain double quote.
                        thSize = thSize.Trim(new[] { '\"' }).Replace("\\\"", "\"");
                        int perInch = int.Parse((string)objects[objects.Length - 1]);
                        aColumn4.Add(GetThreadFamilyForMachining(objects[0].ToString().Trim(new[] { '\"' }),
                            pitch, thSize, perInch));
                        aColumn5.Add(GetRidOffUnusedSizeInCED(thSize, pitch, ParseDouble((string)objects[2]),
                            objects[0].ToString().Trim(new[] { '\"' })));
                        aColumn10.Add(objects[2]);
                        aColumn11.Add(objects[3]);
                        aColumn12.Add(objects[3]);
                        // A pitch of 0 or less puts "" in the Pitch list; that text does not
                        // parse, so InsertArray_Column leaves the cell without a value.
                        if (pitch > 0)
                        {
                            aColumn16.Add(objects[objects.Length - 2]);
                        }
                        else
                            aColumn16.Add("");
                        #endregion
                    }
                    else if (bSimpleExtern)
                    {
                        #region "Writing Simple External data in CED excel file as;"
                        aColumn6.Add("Nominal Thread dia.");
                        aColumn7.Add("Exact");
                        aColumn8.Add(objects[2]);
                        aColumn9.Add(objects[2]);
                        string threadFinal = GetThreadFamily(objects);
                        // Family G becomes type 2, Straight Pipe Thread; every other family in the
                        // straight mode becomes type 1, Standard Thread.
                        if (threadFinal == "G")
                        {
                            aColumn3.Add("Straight Pipe Thread");
                            aColumn1.Add("2");
                        }
                        else
                        {
                            aColumn3.Add("Standard Thread");
                            aColumn1.Add("1");
                        }
                        aColumn4.Add(threadFinal);
                        string thSize = (string)objects[1];
                        thSize = thSize.Trim(new[] { '\"' });
                        aColumn5.Add(thSize);
                        aColumn10.Add(objects[2]);
                        aColumn11.Add(objects[3]);
                        aColumn12.Add(objects[3]);
                        aColumn16.Add(objects[objects.Length - 1]);
                        // Empty texts keep columns N and O aligned with the other lists; tapered
                        // rows put the size there instead.
                        aColumn14.Add("");
                        aColumn15.Add("");
                        #endregion
                    }
                    else if (bIsTapper)
                    {
                        #region "Writing Tapper data in CED excel file as;"
                        aColumn6.Add("Nominal Thread dia.");
                        aColumn7.Add("Exact");
                        aColumn8.Add(objects[2]);
                        aColumn9.Add(objects[2]);
                        aColumn3.Add("Tapered Pipe Thread");
                        aColumn1.Add("3");
                        aColumn4.Add(GetThreadFamily(objects));
                        string thSize = (string)objects[1];
                        thSize = thSize.Trim(new[] { '\"' });
                        aColumn5.Add(thSize);
                        aColumn10.Add(objects[2]);
                        aColumn11.Add(objects[3]);
                        aColumn12.Add(objects[3]);
                        aColumn16.Add(objects[objects.Length - 1]);
                        aColumn14.Add(thSize);
                        aColumn15.Add(thSize);
                        #endregion

                    }
                }
                catch (Exception error)
                {
                }

                if (!bInchMachining)
                {
                    #region Checking for dublicate data
                    string threadName = string.Empty;

                    // The first record is only cached. Later records are checked against all
                    // cached ones before being added, so a record is not compared with itself. A
                    // match needs an exactly equal double, the same family and a different name. A
                    // cached M10 with major 10, followed by M10x1 in family M with major 10,
                    // prints "M10 and M10x1".
                    if (vecMajorDiameter.Count == 0 && vecMinorDiameter.Count == 0)
                    {
                        CreoThread minMin = new CreoThread() { diameter = ParseDouble((string)objects[3]), threadFamily = GetThreadFamily(objects), threadname = (string)objects[1] };
                        CreoThread maxMin = new CreoThread() { diameter = ParseDouble((string)objects[2]), threadFamily = GetThreadFamily(objects), threadname = (string)objects[1] };
                        vecMajorDiameter.Add(maxMin);
                        vecMinorDiameter.Add(minMin);
                    }
                    else
                    {
                        if (IsDublicatedThreads(vecMajorDiameter, vecMinorDiameter, (object[])aData[i], ref threadName))
                        {
                            // Escaped quotes in the collected names are turned back into plain
                            // quotes for the console.
                            Console.WriteLine("Warning: You have same diameter in the following threads: " + threadName.Replace("\\\"", "\""));
                        }

                        CreoThread minMin = new CreoThread() { diameter = ParseDouble((string)objects[3]), threadFamily = GetThreadFamily(objects), threadname = (string)objects[1] };
                        CreoThread maxMin = new CreoThread() { diameter = ParseDouble((string)objects[2]), threadFamily = GetThreadFamily(objects), threadname = (string)objects[1] };
                        vecMajorDiameter.Add(maxMin);
                        vecMinorDiameter.Add(minMin);
                    }
                    #endregion
                }

            }
            // First pass, to sheet 3, the Simple sheet: Sub Type, Size (the major diameter), Fit
            // "Exact" and the major diameter again as numeric Hole Diameter. aColumn13 fills the
            // other slots with nothing to write. This call also creates the output file.
            int nSheet = 3;
            Write_Excel_XLSX(nSheet, sUnit, aColumn6, aColumn8, aColumn7, aColumn8, aColumn13, aColumn13,
                        aColumn13, aColumn13, aColumn13, aColumn13, aColumn13, aColumn13, aColumn13, aColumn13, aColumn13, ref sFullPathFilename,
                        nSheet, ref bInch, ref bMetric, ref asMsg);

            // Both passes add the same success text, and Add_Msg_To_Array keeps it once, so a
            // fully converted table counts as one passed entry.
            if (asMsg != null)
            {
                Add_Msg_To_Array(ref aFailed_LogInfo, standardName + " table - failed to be converted.  " + asMsg);
                asMsg = null;
            }
            else
            {
                Add_Msg_To_Array(ref aPassed_LogInfo, standardName + " table has been converted to " + sFullPathFilename);

            }
            #endregion

            // Second pass, to sheet 4. It writes thread type, sub type, family and size, plus
            // nominal diameter in E, both minor columns in G and H, the texts in N and O, and
            // pitch in V. If the first pass created the file, its unit flag is set and the file is
            // reused.
            nSheet = (int)SheetName.Threaded;
            Write_Excel_XLSX(nSheet, sUnit, aColumn1, aColumn3, aColumn4, aColumn5, aColumn10, aColumn11,
                        aColumn12, aColumn13, aColumn13, aColumn13, aColumn13, aColumn13, aColumn14, aColumn15, aColumn16, ref sFullPathFilename,
                        nSheet, ref bInch, ref bMetric, ref asMsg);
            if (asMsg != null)
            {
                Add_Msg_To_Array(ref aFailed_LogInfo, standardName + " table - failed to be converted.  " + asMsg);
                asMsg = null;
                return;
            }
            else
            {
                Add_Msg_To_Array(ref aPassed_LogInfo, standardName + " table has been converted to " + sFullPathFilename);

            }

        }

        private static object GetRidOffUnusedSizeInCED(string threadSize, double pitch, double diam, string family)
        {
            // Trapezoid and Saw sizes are rebuilt from diameter and pitch: diameter 10 and pitch 2
            // give Tr10x2 or S10x2. Other families keep the size as given.
            if (family == "Trapezoid")
            {
                return "Tr" + diam.ToString() + "x" + pitch.ToString();
            }
            if (family == "Saw")
            {
                return "S" + diam.ToString() + "x" + pitch.ToString();
            }

            return threadSize;
        }

        private static object GetThreadFamilyForMachining(string sFamily, double dPitch, string sThreadSize, int tpi)
        {
            // With a positive pitch and positive threads per inch, the part of the size after its
            // first '-' is appended: UNC with 1/4-20 gives UNCx20. With a positive pitch and no
            // threads per inch, the pitch is appended: M with 1.5 gives Mx1.5. A pitch of 0 or
            // less, or a size without '-', keeps the family unchanged.
            string family = sFamily;
            if (dPitch > 0)
            {
                if (tpi > 0)
                {

                    int n = sThreadSize.IndexOf('-');
                    if (n >= 0)
                    {
                        ++n;
                        family = sFamily + "x" + sThreadSize.Substring(n);
                    }
                }
                else
                    family = sFamily + "x" + dPitch.ToString();
            }
            return family;
        }

        private static string GetFullPath(string outDirPath, string standardName)
        {
            // Names are appended directly onto outDirPath, so it must end with a directory
            // separator. An unrecognized standard returns outDirPath unchanged.
            var outfileName = outDirPath;
            var lowerString = standardName.ToLower();

            if (lowerString == "ansi")
            {
                outfileName += "ANSI Inch_CreoED.xlsx";
            }
            else if (lowerString == "din")
            {
                outfileName += "DIN_CreoED.xlsx";
            }
            else if (lowerString == "british")
            {
                outfileName += "British Standards_CreoED.xlsx";
            }
            else if (lowerString == "metric")
            {
                outfileName += "Metric_CreoED.xlsx";
            }
            else if (lowerString == "machining_inch")
            {
                outfileName += "Machining_Inch_CreoED.xlsx";
            }
            else if (lowerString == "machining_metric")
            {
                outfileName += "Machining_Metric_CreoED.xlsx";
            }
            return outfileName;
        }

        private static bool IsDublicatedThreads(List<CreoThread> cashedMajor, List<CreoThread> cashedMinor,
        object[] v, ref string threadName)
        {

            // Major diameters are checked first, and minor diameters only when no major match
            // exists. Matching pairs are appended to threadName, each followed by a space.
            List<string> threadsMajor = FindDublicateInMajorDiameter(cashedMajor, v);
            if (threadsMajor.Count > 0)
            {
                for (int i = 0; i < threadsMajor.Count; i++)
                {
                    threadName = threadName + threadsMajor[i] + " ";
                }
                return true;
            }
            else
            {
                List<string> threadsMinor = FindDublicateInMinorDiameter(cashedMinor, v);
                if (threadsMinor.Count > 0)
                {
                    for (int i = 0; i < threadsMinor.Count; i++)
                    {
                        threadName = threadName + threadsMinor[i] + " ";
                    }
                    return true;
                }
            }

            return false;
        }

        private static List<string> FindDublicateInMinorDiameter(List<CreoThread> cashedMinor, object[] v)
        {
            // Compares the record's minor diameter at index 3 with each cached entry;
            // GetThreadFamily is recomputed for every comparison.
            List<string> result = new List<string>();
            for (int i = 0; i < cashedMinor.Count; i++)
            {
                if ((cashedMinor[i].diameter == ParseDouble((string)v[3])) &&
                    (cashedMinor[i].threadFamily == GetThreadFamily(v)) &&
                    (cashedMinor[i].threadname != (string)v[1]))
                {
                    string str1 = (string)v[1];
                    result.Add(cashedMinor[i].threadname.Trim(new[] { '\"' }) + " and " + str1.Trim(new[] { '\"' }));
                }
            }
            return result;
        }

        private static List<string> FindDublicateInMajorDiameter(List<CreoThread> cashedMajor, object[] v)
        {
            // The same test on the major diameter at index 2. Each match is reported as "cached
            // and new" with surrounding quotes trimmed.
            List<string> result = new List<string>();

            for (int i = 0; i < cashedMajor.Count; i++)
            {
                if ((cashedMajor[i].diameter == ParseDouble((string)v[2])) &&
                    (cashedMajor[i].threadFamily == GetThreadFamily(v)) &&
                    (cashedMajor[i].threadname != (string)v[1]))
                {
                    string str1 = (string)v[1];
                    result.Add(cashedMajor[i].threadname.Trim(new[] { '\"' }) + " and " + str1.Trim(new[] { '\"' }));
                }
            }
            return result;
        }

        private static string GetThreadFamily(object[] dataFromThread)
        {
            // A family containing "xp" gets every p replaced by the pitch from the last element,
            // rounded to 2 decimals: Mxp with 1.25 becomes Mx1.25. Any other family is returned
            // with surrounding quotes removed.
            string retValue = (string)dataFromThread[0];
            if (retValue.Contains("xp"))
            {
                double data = ParseDouble(dataFromThread[dataFromThread.Length - 1].ToString());
                return retValue.Replace("p", Math.Round(data, 2).ToString()).Trim(new[] { '\"' });
            }
            return retValue.Trim(new[] { '\"' });

        }

        public static void Add_Msg_To_Array(ref ArrayList aLogInfo, string sMessage)
        {
            // Each stored message is compared exactly and case-sensitively. The new one is added
            // only if none matches, so adding the same text twice leaves one entry.
            Boolean bFound = false;

            for (int i = 0; i <= (aLogInfo.Count - 1); i++)
            {
                string sTemp = aLogInfo[i].ToString();

                if (sMessage == sTemp)
                {
                    bFound = true;
                    break;
                }
            }
            if (!bFound)
            {
                aLogInfo.Add(sMessage);

            }
        }

        // A check to see if a file opened is indeed a valid hole excel file from hole feature converter.
        private static Boolean TemplateFile_Format_Correct(String sFilename)
        {
            SpreadsheetDocument spSheet = null;
            try
            {
                spSheet = SpreadsheetDocument.Open(sFilename, false);
            }
            catch (Exception Err1)
            {
            }

            using (spSheet)
            {
                try
                {
                    WorkbookPart workbookPart = spSheet.WorkbookPart;

                    // Six sheets is the count CreateFile_From_Scratch produces; any other count
                    // rejects the file as a template.
                    if (workbookPart.Workbook.GetFirstChild<Sheets>().Count() != 6)
                    {
                        return false;
                    }
                    spSheet.Close();
                }
                catch (Exception Err)
                {
                }

                return true;
            }
        }

        public static void LocationOfExecutable()
        {
            try
            {
                // Uses the WinForms Application.ExecutablePath, so the log goes beside the running
                // program. getCustomPath must run first, because customPath is checked below.
                System.IO.FileInfo fileInfo = new System.IO.FileInfo(Application.ExecutablePath);
                sEXEPath = fileInfo.DirectoryName;

                sOutputLog = sEXEPath + @"\Output_Log.txt";
                sLocalizedTemplate = sEXEPath + @"\Holes.xlsx";

                // File.Exists returns false for a null or empty path, so a missing install path
                // just turns the template off.
                if (File.Exists(customPath))
                {
                    if (TemplateFile_Format_Correct(customPath))
                    {
                        bHoleTemplate_Found = true;

                    }
                    else
                    {
                        bHoleTemplate_Found = false;
                    }
                }
                else
                {
                    bHoleTemplate_Found = false;
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Converts agraguted hole data for spesific standard.
        /// </summary>
        /// <param name="out_file_path">This is path for temporary ouput file.</param>
        /// <param name="dataFromCreoAboutThreads">Thread aggregated data.</param>
        /// <param name="tableName">View name that we want to have an output for.</param>
        /// <param name="outDirPath">That is a combined folder path for outputed file from specific standard table.</param>
        /// <param name="excelFileName">default name of excel file, in our case it is HoleDatabase</param>
        public static void ConvertHolesToXlsxFile(ref string out_file_path, object[] dataFromCreoAboutThreads, ref string tableName,
            ref string outDirPath, ref string excelFileName)
        {
            // Order matters: the log lists are reset and standardName is set before getCustomPath
            // and LocationOfExecutable fill the path state that Write_Out_File_Data relies on.
            ArrayList aFilenames = new ArrayList();

            aFailed_LogInfo = new ArrayList();
            aPassed_LogInfo = new ArrayList();

            Boolean bFailure = false;
            Boolean bWrite_Data = true;

            standardName = tableName;

            #region "For hole feature converion."
            getCustomPath();
            #endregion

            LocationOfExecutable();

            try
            {
                if (bWrite_Data == true)
                {

                    // This is to write out the sizes to the tables.
                    Write_Out_File_Data(ref dataFromCreoAboutThreads, ref bFailure, ref outDirPath, ref excelFileName);
                    if (bFailure)
                    {
                        Add_Msg_To_Array(ref aFailed_LogInfo, outDirPath + ": Problem writing out the modified file.");
                    }
                }
            }
            catch (Exception err)
            {
            }

            // The counts are taken before the header lines are inserted, so they count only
            // messages.
            nFailed = aFailed_LogInfo.Count;
            nPassed = aPassed_LogInfo.Count;



            // The resulting log reads: Total Files, Converted Files: n and Failed Files: n, then a
            // blank line and a "Converted Files:" heading above the messages when n > 0.
            aPassed_LogInfo.Insert(0, "Total Files: " + nTotal_Files_To_Convert.ToString());
            aPassed_LogInfo.Insert(1, "Converted Files: " + nPassed.ToString());
            aPassed_LogInfo.Insert(2, "Failed Files: " + nFailed.ToString());

            if (nPassed > 0)
            {
                aPassed_LogInfo.Insert(3, "");
                aPassed_LogInfo.Insert(4, "Converted Files:");

            }

            // Written without append, so each conversion replaces the previous log; failures are
            // then appended below under their own heading.
            Write_Out_Array(sOutputLog, aPassed_LogInfo, false);

            if (nFailed > 0)
            {
                aFailed_LogInfo.Insert(0, "");
                aFailed_LogInfo.Insert(1, "Failed Files:");
                Write_Out_Array(sOutputLog, aFailed_LogInfo, true);
            }

            String sMessage = "Passed: " + nPassed.ToString() + System.Environment.NewLine +
                "Failed: " + nFailed.ToString();
        }

        /*
        * This function outputs the results to a log file.
        */
        public static void Write_Out_Array(String sFilename, ArrayList aOutputArray, Boolean bAppend)
        {
            // Creates the target folder when needed, then writes each element on its own line
            // using its ToString. Errors in either step are caught and dropped.
            int i = 0;

            try
            {
                FileInfo file = new FileInfo(sFilename);

                if (!file.Directory.Exists)
                {
                    file.Directory.Create();
                }

            }
            catch (Exception error)
            {
            }


            // bAppend false truncates an existing file. Encoding.Default is the system's default
            // code page on .NET Framework.
            try
            {

                // Write out the file contents and append the data to the end of the 
                // file if it already exists by setting bAppend == true value.
                StreamWriter sr = new StreamWriter(sFilename, bAppend, Encoding.Default);

                for (i = 0; i <= (aOutputArray.Count - 1); i++)
                {
                    sr.WriteLine(aOutputArray[i]);
                }

                sr.Close();
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// This function helps to convert the diameter value from object into double. 
        /// We are using it instead of Convert.ToDouble, becase .NET will take the diameter value in culture defined format, 
        /// but Creo will always send is in English format e.g. 2.0 or 2.5. 
        /// If user set Russian culture to his machine, Convert.ToDouble will return 2.0 or 2.5 as 25, and our excel table will be polluted.
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        private static double ParseDouble(string str)
        {
            // Throws FormatException for text that is not a number and ArgumentNullException for
            // null.
            return Double.Parse(str, CultureInfo.InvariantCulture);
        }
    }
}
