// BRIDAVEX.Base: the interfaces, enums, lists and filters shared by the document library (016) and
// the utilities (029).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using AlleVia.Common.Streams;

namespace BRIDAVEX.Base
{
   public enum DOCATTRIB
   {
      DOC_ID = 0,
      DOC_CATIDs = 1,
      PART_NAME = 2,
      DISPLAY_PATH = 3,
      DOC_VERNUM = 4,
      DOC_REVNUM = 5,
      DOC_STN = 6,
      DOC_PRT = 7,
      DOC_EXT = 8,
      FILE_NAME = 9,
      FILE_PATH = 10,
      DOC_GUID = 11
   }

   public enum Comparation
   {
      eq = 0,
      ne = 1,
      lt = 2,
      le = 3,
      gt = 4,
      ge = 5,
      like = 6
   }

   /// <summary>Document status as stored in documents.status.</summary>
   public enum STATUS
   {
      OK = 0,
      ST_INPUT = 1,
      ST_WAIT_4_DR = 2,
      ST_IN_EOF = 3,
      MISSING = 255
   }

   public enum LinkType
   {
      File = 0,
      InterFile = 1
   }

   /// <summary>A GUID with the version of the category or part it names.</summary>
   public class GUIDVer
   {
      public GUIDVer() { GUID = ""; Version = new VersionNumber(0); }
      public GUIDVer(string guid, int version) { GUID = guid; Version = new VersionNumber(version); }

      public string GUID { get; set; }
      public VersionNumber Version { get; set; }

      public override string ToString() { return GUID + ";" + Version.ToInteger(); }
   }

   public struct VersionNumber
   {
      private readonly int _value;
      public VersionNumber(int value) { _value = value; }
      public int ToInteger() { return _value; }
      public override string ToString() { return _value.ToString(); }
      public static implicit operator VersionNumber(int v) { return new VersionNumber(v); }
      public static implicit operator int(VersionNumber v) { return v._value; }
   }

   public interface I_SMAPProperty
   {
      int ID { get; }
      string GUIDProp { get; }
      string Name { get; }
      PROP_CLASS SmapTyp { get; }
      UNIT_CLASS UnitClass { get; }
      UNIT Unit { get; }
      string CustomUnit { get; }
   }

   /// <summary>A property definition of a category (a row of cats_prop).</summary>
   public class SMAPProperty : I_SMAPProperty
   {
      public SMAPProperty(int id, string guidProp, string name, PROP_CLASS smapTyp, UNIT_CLASS unitClass, UNIT unit, string customUnit)
      {
         ID = id; GUIDProp = guidProp; Name = name; SmapTyp = smapTyp; UnitClass = unitClass; Unit = unit; CustomUnit = customUnit ?? "";
      }
      public int ID { get; private set; }
      public string GUIDProp { get; private set; }
      public string Name { get; private set; }
      public PROP_CLASS SmapTyp { get; private set; }
      public UNIT_CLASS UnitClass { get; private set; }
      public UNIT Unit { get; private set; }
      public string CustomUnit { get; private set; }
   }

   public interface I_PropArray : IEnumerable
   {
      int Count { get; }
      bool HasProp(int id);
      void Add(I_SMAPProperty prop);
      I_SMAPProperty GetProp(int id);
   }

   /// <summary>Property definitions by id, in the order they were added.</summary>
   public class CatPropLT : I_PropArray
   {
      private readonly List<I_SMAPProperty> _list = new List<I_SMAPProperty>();
      private readonly Dictionary<int, I_SMAPProperty> _byId = new Dictionary<int, I_SMAPProperty>();

      public int Count { get { return _list.Count; } }
      public bool HasProp(int id) { return _byId.ContainsKey(id); }
      public void Add(I_SMAPProperty prop) { _byId.Add(prop.ID, prop); _list.Add(prop); }
      public I_SMAPProperty GetProp(int id) { I_SMAPProperty p; return _byId.TryGetValue(id, out p) ? p : null; }
      public void Clear() { _list.Clear(); _byId.Clear(); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>One property value of a document (a row of prop_vals).</summary>
   public class PropValTwin
   {
      private readonly double[] _num = new double[2];

      public PropValTwin() { strVal = ""; strValForm = ""; }
      public PropValTwin(int idProp, double num, string str, PROP_CLASS smapTyp, VAL_FORMAT valFormat)
      {
         Id_prop = idProp; _num[0] = num; _num[1] = num; strVal = str ?? ""; strValForm = strVal; SmapTyp = smapTyp; ValFormat = valFormat;
      }

      public int Id_prop { get; set; }
      public string strVal { get; set; }
      /// <summary>The value as shown: the text for strings, the formatted number(s) otherwise.</summary>
      public string strValForm { get; set; }
      public PROP_CLASS SmapTyp { get; set; }
      public VAL_FORMAT ValFormat { get; set; }

      /// <summary>Index 0 is the value or lower bound, index 1 the upper bound of an interval.</summary>
      public double numVal(int i) { return _num[i]; }
      public void SetNumVal(int i, double value) { _num[i] = value; }
   }

   /// <summary>Property values of one document by property id.</summary>
   public class PropValList : IEnumerable
   {
      private readonly List<PropValTwin> _list = new List<PropValTwin>();
      private readonly Dictionary<int, PropValTwin> _byId = new Dictionary<int, PropValTwin>();

      public int Count { get { return _list.Count; } }
      public bool Has(int idProp) { return _byId.ContainsKey(idProp); }
      public PropValTwin this[int idProp] { get { PropValTwin v; return _byId.TryGetValue(idProp, out v) ? v : null; } }
      public void Add(PropValTwin v)
      {
         PropValTwin old;
         if (_byId.TryGetValue(v.Id_prop, out old)) _list.Remove(old);
         _byId[v.Id_prop] = v; _list.Add(v);
      }
      public void Clear() { _list.Clear(); _byId.Clear(); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   public interface I_Document
   {
      int ID { get; set; }
      int ID_Cat { get; set; }
      GUIDVer GUIDVer { get; set; }
      int StatusID { get; set; }
      string FilePath { get; set; }
      string PartName { get; }
      string DisplayStatus { get; }
      PropValList Properties { get; }
      /// <summary>Takes the values of a documents row.</summary>
      void SetDBData(DataRow row);
   }

   public interface I_Category
   {
      int ID { get; }
      GUIDVer GUIDVer { get; set; }
      string Specification { get; }
      I_PropArray Properties { get; }
      I_Document getNew();
      void Add(I_Document value);
      I_Document GetDocByID(int id);
      /// <summary>Takes the values of a categories row.</summary>
      void SetDBData(DataRow row);
   }

   public interface ICountable : IEnumerable
   {
      int Count { get; }
   }

   public class CountableStringCollection : ICountable
   {
      private readonly List<string> _list = new List<string>();
      public int Count { get { return _list.Count; } }
      /// <summary>A string already in the collection is not added again.</summary>
      public void Add(string s) { if (!_list.Contains(s)) _list.Add(s); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>Enumerates the keys of a dictionary, or the items of a string array.</summary>
   public class CountableWrapStringDict : ICountable
   {
      private readonly string[] _array;
      public CountableWrapStringDict(Dictionary<string, string> dictionary) { Dictionary = dictionary; }
      public CountableWrapStringDict(string[] items) { _array = items ?? new string[0]; }

      public Dictionary<string, string> Dictionary { get; private set; }
      public int Count { get { return Dictionary != null ? Dictionary.Count : _array.Length; } }
      public IEnumerator GetEnumerator() { return Dictionary != null ? (IEnumerator)Dictionary.Keys.GetEnumerator() : _array.GetEnumerator(); }
   }

   /// <summary>Documents attributes (the DOC_ columns of a grid).</summary>
   public class DocAttribList : IEnumerable
   {
      private readonly List<DOCATTRIB> _list = new List<DOCATTRIB>();
      public int Count { get { return _list.Count; } }
      public void Add(DOCATTRIB a) { if (!_list.Contains(a)) _list.Add(a); }
      public void AddFrom(DocAttribList other) { if (other != null) foreach (DOCATTRIB a in other) Add(a); }
      public bool Contains(DOCATTRIB a) { return _list.Contains(a); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>Property ids (the property columns of a grid).</summary>
   public class PropertyIDList : IEnumerable
   {
      private readonly List<int> _list = new List<int>();
      public int Count { get { return _list.Count; } }
      public void Add(int id) { if (!_list.Contains(id)) _list.Add(id); }
      public bool Contains(int id) { return _list.Contains(id); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>A list of categories, by id, GUID or GUID and version.</summary>
   public abstract class CatList : IEnumerable
   {
      protected readonly ArrayList Items = new ArrayList();
      public int Count { get { return Items.Count; } }
      public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
   }

   public class CatListID : CatList
   {
      public void Add(int id) { if (!Items.Contains(id)) Items.Add(id); }
      public bool Contains(int id) { return Items.Contains(id); }
   }

   public class CatListGUID : CatList
   {
      public void Add(string guid) { if (!Items.Contains(guid)) Items.Add(guid); }
   }

   public class CatListGUIDVer : CatList
   {
      public void Add(GUIDVer gv) { Items.Add(gv); }
   }

   /// <summary>One condition on a document attribute.</summary>
   public class DocClause
   {
      public DocClause(DOCATTRIB attrib, Comparation comparator, object value) { Attrib = attrib; Comparator = comparator; Value = value; }
      public DOCATTRIB Attrib { get; set; }
      public Comparation Comparator { get; set; }
      public object Value { get; set; }
   }

   /// <summary>Document clauses joined by OR.</summary>
   public class DocCNFTerm : IEnumerable
   {
      private readonly List<DocClause> _list = new List<DocClause>();
      public int Count { get { return _list.Count; } }
      public void Add(DocClause c) { _list.Add(c); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>One condition on a characteristic value.</summary>
   public class FilterClause
   {
      public Comparation Comparator { get; set; }
      public object Value { get; set; }
   }

   /// <summary>A condition on the characteristic with the given GUID.</summary>
   public class FilterClauseGUID : FilterClause
   {
      public FilterClauseGUID(string guidProp) { GUIDProp = guidProp; }
      public string GUIDProp { get; private set; }
   }

   /// <summary>Clauses joined by AND, over the categories of CatList.</summary>
   public class DNFFilterTerm : IEnumerable
   {
      private readonly List<FilterClause> _list = new List<FilterClause>();
      public DNFFilterTerm(CatList catList) { CatList = catList; }
      public CatList CatList { get; private set; }
      public int Count { get { return _list.Count; } }
      public FilterClause this[int i] { get { return _list[i]; } }
      public void Add(FilterClause c) { _list.Add(c); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>Terms joined by OR.</summary>
   public class DNFFilter : IEnumerable
   {
      private readonly List<DNFFilterTerm> _list = new List<DNFFilterTerm>();
      public int Count { get { return _list.Count; } }
      public DNFFilterTerm this[int i] { get { return _list[i]; } }
      public void Add(DNFFilterTerm t) { _list.Add(t); }
      public IEnumerator GetEnumerator() { return _list.GetEnumerator(); }
   }

   /// <summary>The value of one characteristic, by its GUID.</summary>
   public class CharValue
   {
      public CharValue(string guidProp) { GUIDProp = guidProp; }
      public string GUIDProp { get; private set; }
      public object Value { get; set; }
   }

   /// <summary>Characteristic values of one document of a category.</summary>
   public class CatValues : IEnumerable
   {
      private readonly Dictionary<string, CharValue> _values = new Dictionary<string, CharValue>(StringComparer.OrdinalIgnoreCase);
      public CatValues(GUIDVer categoryGUIDVer) { CategoryGUIDVer = categoryGUIDVer; }
      public GUIDVer CategoryGUIDVer { get; private set; }
      public void Add(CharValue v) { _values[v.GUIDProp] = v; }
      /// <summary>Nothing for a GUID without a value.</summary>
      public CharValue this[string guidProp] { get { CharValue v; return _values.TryGetValue(guidProp, out v) ? v : null; } }
      public IEnumerator GetEnumerator() { return _values.Values.GetEnumerator(); }
   }

   public class MultiLangException : Exception
   {
      public MultiLangException(string message) : base(message) { }
      public MultiLangException(string message, Exception inner) : base(message, inner) { }
   }

   public class TransformException : Exception
   {
      public TransformException(string message) : base(message) { }
   }

   public class DBCannotConnectException : Exception
   {
      public DBCannotConnectException(string message) : base(message) { }
      public DBCannotConnectException(string message, Exception inner) : base(message, inner) { }
   }

   /// <summary>A file name that another document in the database already has.</summary>
   public class FilenameExistsInDB : Exception
   {
      public FilenameExistsInDB(string message) : base(message) { }
   }

   /// <summary>An upload to a managed platform failed; abort ends the whole run.</summary>
   public class WebUploadException : Exception
   {
      public WebUploadException(string message, bool abort) : base(message) { this.abort = abort; }
      public bool abort;
   }

   /// <summary>A read-only file stream that lets other readers and writers open the file too.</summary>
   public class ReadFileStream : System.IO.FileStream
   {
      public ReadFileStream(string path, System.IO.FileMode mode)
         : base(path, mode, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite) { }
   }
}
