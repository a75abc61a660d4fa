// CADTeam.Common: the maker's language-resource strings (LRS), the singleton that serves them, and
// the LangRes component that the forms' designer code places on them.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Xml.Linq;

namespace CADTeam.Common
{
   /// <summary>One shared instance of T per process.</summary>
   public static class Singleton<T> where T : new()
   {
      private static T _instance;
      private static readonly object _lock = new object();

      public static T Instance
      {
         get
         {
            lock (_lock)
            {
               if (_instance == null) _instance = new T();
               return _instance;
            }
         }
      }
   }

   /// <summary>
   /// Language resource strings: key to text in the current language. A key without a text gives
   /// the caller's default. Texts are read from lrs.xml beside the program
   /// (&lt;lrs&gt;&lt;s key="…"&gt;text&lt;/s&gt;&lt;/lrs&gt;) when that file exists.
   /// </summary>
   public class LRS
   {
      private readonly Dictionary<string, string> _texts = new Dictionary<string, string>(StringComparer.Ordinal);

      public LRS()
      {
         try
         {
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lrs.xml");
            if (File.Exists(file))
               foreach (XElement s in XDocument.Load(file).Root.Elements("s"))
                  _texts[(string)s.Attribute("key")] = s.Value;
         }
         catch (Exception) { }
      }

      public string this[string key, string defaultText]
      {
         get
         {
            string text;
            return key != null && _texts.TryGetValue(key, out text) ? text : defaultText;
         }
      }

      public void Add(string key, string text) { _texts[key] = text; }
   }

   public enum LRSOption
   {
      Disabled = 0,
      Enabled = 1
   }

   /// <summary>
   /// Translates the texts of the controls marked LRS-able when initialisation ends: the key of a
   /// control is ControlClass + "." + control name (the form itself under ControlClass alone).
   /// </summary>
   public class LangRes : Component, ISupportInitialize
   {
      private readonly Dictionary<Control, LRSOption> _controls = new Dictionary<Control, LRSOption>();

      public LangRes() { }
      public LangRes(IContainer container) { if (container != null) container.Add(this); }

      public string ControlClass { get; set; }
      public string Namespace { get; set; }
      public Control Parent { get; set; }

      public void SetLRSable(Control control, LRSOption option) { _controls[control] = option; }

      public LRSOption GetLRSable(Control control)
      {
         LRSOption o;
         return _controls.TryGetValue(control, out o) ? o : LRSOption.Disabled;
      }

      public void BeginInit() { }

      public void EndInit()
      {
         foreach (KeyValuePair<Control, LRSOption> kv in _controls)
         {
            if (kv.Value != LRSOption.Enabled) continue;
            string key = kv.Key == Parent ? ControlClass : ControlClass + "." + kv.Key.Name;
            kv.Key.Text = Singleton<LRS>.Instance[key, kv.Key.Text];
         }
      }
   }
}
