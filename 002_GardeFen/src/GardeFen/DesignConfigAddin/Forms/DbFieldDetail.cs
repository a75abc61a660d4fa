/*
 * Builds one column description from a row of a column schema table: with the flag set it reads a
 * data reader's schema columns, otherwise the OLE DB schema columns. A column counts as a key when
 * its name is in the supplied list, and position and size use -1 as their fallback.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.BaseAddIn;

namespace GardeFen.DesignConfigAddin.Forms
{
    public class DbFieldDetail
    {
        public enum E_FieldRole
        { None, Value, Label, Image, Visible, Tags }

        public string Name;
        public string Description;
        public string DataType;
        public bool IsPrimaryKey;
        public bool IsAutoincrement;
        public int Position;
        public int MaxChar;

        public E_FieldRole eRole;
        /// <summary>
        /// None gives an empty string; any other role gives its upper-case name, e.g. Image gives
        /// IMAGE.
        /// </summary>
        public string eRole_Text => (eRole == E_FieldRole.None) ? "" : eRole.ToString().ToUpper();

        public DbFieldDetail(DataRow row, bool UseOdbc, List<string> pkList)
        {
            if (UseOdbc)
            {
                this.Name = row["ColumnName"]?.ToString() ?? "";
                // The ODBC reader's schema table holds no description and names the position ColumnOrdinal.
                this.Description = "";
                this.DataType = row["DataType"]?.ToString() ?? "";
                // A null key list leaves the column as not a key; the name must match exactly.
                this.IsPrimaryKey = pkList?.Contains(this.Name) ?? false;
                this.IsAutoincrement = false;
                this.Position = SafeUtil.ParseInt(row["ColumnOrdinal"], -1);
                this.MaxChar = SafeUtil.ParseInt(row["ColumnSize"], -1);
            }
            else
            {
                this.Name = row["COLUMN_NAME"]?.ToString() ?? "";
                this.Description = row["DESCRIPTION"]?.ToString() ?? "";
                // The numeric type code is cast to OleDbType, so an undefined code prints as its
                // bare number.
                this.DataType = ((OleDbType)row["DATA_TYPE"]).ToString();
                this.IsPrimaryKey = pkList?.Contains(this.Name) ?? false;
                this.IsAutoincrement = false;
                this.Position = SafeUtil.ParseInt(row["ORDINAL_POSITION"], -1);
                this.MaxChar = SafeUtil.ParseInt(row["CHARACTER_MAXIMUM_LENGTH"], -1);
            }
            // Strips namespace prefixes, e.g. System.Int32 becomes Int32.
            this.DataType = this.DataType.Replace("System.", "");
        }
    }
}
