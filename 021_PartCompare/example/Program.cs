// README example of 021: reads the property sets of two parts of the host stand-in (two files in
// the host's format, or two parts made here), builds a ComparisonGroup of one set (default
// Custom) and prints it as XML.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using PartCompare;
using PartCompare.Application;
using PartCompare.Domain.Entities;
using SEF = SolidEdge.Framework.Interop;

static class Program
{
    static int Main(string[] args)
    {
        string group = args.Length == 1 || args.Length == 3 ? args[args.Length - 1] : "Custom";
        var labels = new Dictionary<string, string> { { "NA", "n/a" } };
        AppConstants.SetLocalizationSource(key => labels.TryGetValue(key, out var text) ? text : key);

        var app = new SolidEdgeHost.Application();
        try
        {
            SEF.SolidEdgeDocument reference, modified;
            if (args.Length >= 2)
            {
                reference = (SEF.SolidEdgeDocument)app.Documents.Open(args[0]);
                modified = (SEF.SolidEdgeDocument)app.Documents.Open(args[1]);
            }
            else
            {
                reference = MakePart(app, "Steel", ("Weight", "9.4 kg"), ("Supplier", "Acme"), ("Volume", "0.0012"));
                modified = MakePart(app, "Aluminium", ("Weight", "3.2 kg"), ("Finish", "anodised"), ("Volume", "0.0012"));
            }

            var comparison = new ComparisonGroup(group, Read(reference), Read(modified));
            var serializer = new XmlSerializer(typeof(ComparisonGroup));
            serializer.Serialize(Console.Out, comparison);
            Console.WriteLine();
            return 0;
        }
        finally
        {
            app.Quit();
        }
    }

    static SEF.SolidEdgeDocument MakePart(SolidEdgeHost.Application app, string material, params (string name, string value)[] custom)
    {
        var part = (SEF.SolidEdgeDocument)app.Documents.Add("SolidEdge.PartDocument");
        ((SEF.Properties)part.Properties.Item("MechanicalModeling")).Add("Material", material);
        var properties = (SEF.Properties)part.Properties.Item("Custom");
        foreach (var (name, value) in custom)
        {
            properties.Add(name, value);
        }
        return part;
    }

    // Every property of every set of the document, as text, grouped by set name.
    static DocumentProperties Read(SEF.SolidEdgeDocument document)
    {
        var properties = new DocumentProperties();
        foreach (SEF.Properties set in document.Properties)
        {
            foreach (SEF.Property property in set)
            {
                properties.Add(new DocumentProperty(set.Name, property.Name, property.Value?.ToString()));
            }
        }
        return properties;
    }
}
