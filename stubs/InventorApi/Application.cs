// Stand-in (Inventor, a CAD system that can't be had here): the application object with ProgId
// "Inventor.Application", its documents, asset libraries and design project. It keeps everything in
// memory; material libraries are read from plain text files (see AssetLibrary.cs). At start it opens
// the stand-in's own libraries, Inventor/Libraries/*.adsklib beside this assembly.
namespace Inventor
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;

    public enum DocumentTypeEnum
    {
        kUnknownDocumentObject,
        kPartDocumentObject,
    }

    [ComVisible(true)]
    [ProgId("Inventor.Application")]
    public class Application
    {
        public Application()
        {
            Documents = new Documents();
            AssetLibraries = new AssetLibraries();
            string folder = Path.Combine(Path.GetDirectoryName(typeof(Application).Assembly.Location), "Inventor");
            string libraries = Path.Combine(folder, "Libraries");
            if (Directory.Exists(libraries))
                foreach (var file in Directory.GetFiles(libraries, "*.adsklib").OrderBy(f => f, StringComparer.Ordinal))
                    AssetLibraries.Open(file);
            DesignProjectManager = new DesignProjectManager(new DesignProject
            {
                FullFileName = Path.Combine(folder, "Default.ipj"),
                DesignDataPath = Path.Combine(folder, "Design Data") + Path.DirectorySeparatorChar,
                ActiveMaterialLibrary = AssetLibraries.Cast<AssetLibrary>().FirstOrDefault(),
            });
        }

        public bool Visible { get; set; }
        public Documents Documents { get; }
        public AssetLibraries AssetLibraries { get; }
        public DesignProjectManager DesignProjectManager { get; }

        public void Quit()
        {
            Documents.List.Clear();
        }
    }

    public class Documents : IEnumerable
    {
        internal List<Document> List { get; } = new List<Document>();

        public int Count => List.Count;

        public Document Add(DocumentTypeEnum DocumentType, string TemplateFileName = "", bool CreateVisible = true)
        {
            var doc = new Document(this, DocumentType);
            List.Add(doc);
            return doc;
        }

        /// <summary>Enumerates a copy, so that documents may be closed while walking the list.</summary>
        public IEnumerator GetEnumerator() => List.ToArray().GetEnumerator();
    }

    public class Document
    {
        private readonly Documents documents;

        internal Document(Documents documents, DocumentTypeEnum type)
        {
            this.documents = documents;
            DocumentType = type;
        }

        public DocumentTypeEnum DocumentType { get; }

        public void Close(bool SkipSave = false) => documents.List.Remove(this);
    }

    public class DesignProjectManager
    {
        internal DesignProjectManager(DesignProject active) => ActiveDesignProject = active;

        public DesignProject ActiveDesignProject { get; }
    }

    public class DesignProject
    {
        public string FullFileName { get; internal set; }
        /// <summary>Ends with a separator.</summary>
        public string DesignDataPath { get; internal set; }
        public AssetLibrary ActiveMaterialLibrary { get; internal set; }
    }
}
