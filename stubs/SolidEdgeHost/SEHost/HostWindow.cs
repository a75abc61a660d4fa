// Stand-in for the CAD host program's main window: the active document as lists (variables,
// properties, features, occurrences, relations, sheets), the add-ins' commands as a menu, their
// edge-bar pages as docked tabs, the add-ins' right-click menu on an occurrence, and File New/Open/Save.
namespace SolidEdgeHost
{
    using System;
    using System.Drawing;
    using System.Globalization;
    using System.Linq;
    using System.Windows.Forms;
    using SEF = SolidEdge.Framework.Interop;

    public partial class HostWindow : Form
    {
        private readonly Application app;
        private readonly MenuStrip menu = new MenuStrip();
        private readonly ToolStripMenuItem addInMenu = new ToolStripMenuItem("&Add-Ins");
        private readonly TabControl edgeBar = new TabControl { Dock = DockStyle.Fill };
        private readonly ListView list = new ListView { Dock = DockStyle.Fill, View = System.Windows.Forms.View.Details, FullRowSelect = true, MultiSelect = false };
        private readonly StatusStrip status = new StatusStrip();
        private readonly ToolStripStatusLabel statusText = new ToolStripStatusLabel();

        public HostWindow(Application app)
        {
            this.app = app;
            Text = "CAD host stand-in";
            Size = new Size(1000, 650);
            app.hWnd = Handle.ToInt32();

            var file = new ToolStripMenuItem("&File");
            file.DropDownItems.Add(NewItem("New &Part", "SolidEdge.PartDocument"));
            file.DropDownItems.Add(NewItem("New &Sheet Metal", "SolidEdge.SheetMetalDocument"));
            file.DropDownItems.Add(NewItem("New &Assembly", "SolidEdge.AssemblyDocument"));
            file.DropDownItems.Add(NewItem("New &Draft", "SolidEdge.DraftDocument"));
            file.DropDownItems.Add(new ToolStripSeparator());
            file.DropDownItems.Add("&Open...", null, (s, e) => Guard(OpenFile));
            file.DropDownItems.Add("&Save", null, (s, e) => Guard(SaveFile));
            file.DropDownItems.Add("Save &As...", null, (s, e) => Guard(SaveFileAs));
            file.DropDownItems.Add("&Close", null, (s, e) => Guard(() => Active?.Close(false)));
            file.DropDownItems.Add(new ToolStripSeparator());
            file.DropDownItems.Add("E&xit", null, (s, e) => Close());
            var view = new ToolStripMenuItem("&View");
            view.DropDownItems.Add("&Refresh", null, (s, e) => RefreshAll());
            menu.Items.AddRange(new ToolStripItem[] { file, view, addInMenu });
            MainMenuStrip = menu;

            list.Columns.Add("Kind", 110);
            list.Columns.Add("Name", 220);
            list.Columns.Add("Value", 260);
            list.Columns.Add("More", 300);
            list.MouseUp += ListMouseUp;

            var split = new SplitContainer { Dock = DockStyle.Fill };
            Load += (s, e) => split.SplitterDistance = 300;
            split.Panel1.Controls.Add(edgeBar);
            split.Panel2.Controls.Add(list);
            status.Items.Add(statusText);
            Controls.Add(split);
            Controls.Add(status);
            Controls.Add(menu);

            app.DocumentsChanged += (s, e) => RefreshAll();
            FormClosing += (s, e) => app.Quit();
            RefreshAll();
        }

        private Document Active => ((Documents)app.Documents).Active;

        /// <summary>Follows an add-in's commands and pages.</summary>
        public void Watch(AddIn addIn)
        {
            addIn.Changed += (s, e) => RefreshAll();
            RefreshAll();
        }

        /// <summary>Runs an add-in command (as a click on its menu item does), then shows the document again.</summary>
        public void Run(int commandId)
        {
            var owner = ((AddIns)app.AddIns).List.FirstOrDefault(a => a.Commands.Any(c => c.Id == commandId));
            if (owner != null && !owner.IsCommandEnabled(commandId))
            {
                statusText.Text = "Command " + commandId + " is disabled.";
                return;
            }
            Guard(() => ((AddIns)app.AddIns).RunCommand(commandId));
            RefreshAll();
        }

        private ToolStripMenuItem NewItem(string text, string progId)
        {
            return new ToolStripMenuItem(text, null, (s, e) => Guard(() => app.Documents.Add(progId)));
        }

        private void OpenFile()
        {
            using (var dialog = new OpenFileDialog { Filter = "Documents (*.par;*.psm;*.asm;*.dft)|*.par;*.psm;*.asm;*.dft|All files (*.*)|*.*" })
                if (dialog.ShowDialog(this) == DialogResult.OK) app.Documents.Open(dialog.FileName);
        }

        private void SaveFile()
        {
            if (Active == null) return;
            if (string.IsNullOrEmpty(Active.FullName)) SaveFileAs();
            else Active.Save();
            RefreshAll();
        }

        private void SaveFileAs()
        {
            if (Active == null) return;
            using (var dialog = new SaveFileDialog { FileName = Active.Name + Active.Extension, Filter = "Document (*" + Active.Extension + ")|*" + Active.Extension })
                if (dialog.ShowDialog(this) == DialogResult.OK) Active.SaveAs(dialog.FileName);
        }

        private void Guard(Action action)
        {
            try
            {
                action();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void RefreshAll()
        {
            if (IsDisposed) return;
            var doc = Active;
            Text = "CAD host stand-in" + (doc == null ? "" : " - " + doc.Name + (doc.Dirty ? " *" : ""));
            statusText.Text = app.StatusBar;
            RefreshAddInMenu(doc);
            RefreshEdgeBar(doc);
            RefreshList(doc);
        }

        private void RefreshAddInMenu(Document doc)
        {
            addInMenu.DropDownItems.Clear();
            string catId = EnvironmentCatIds.For(doc?.Type ?? SEF.DocumentTypeConstants.igUnknownDocument);
            foreach (AddIn addIn in (AddIns)app.AddIns)
            {
                var commands = addIn.Commands.Where(c => string.Equals(c.EnvironmentCatId, catId, StringComparison.OrdinalIgnoreCase)).ToList();
                if (commands.Count == 0) continue;
                var item = new ToolStripMenuItem(commands[0].Category ?? addIn.Description);
                foreach (var command in commands)
                {
                    var id = command.Id;
                    var owner = addIn;
                    item.DropDownItems.Add(new ToolStripMenuItem(command.Caption, null, (s, e) => { Guard(() => owner.RaiseCommand(id)); RefreshAll(); }) { ToolTipText = command.Tooltip, Enabled = owner.IsCommandEnabled(id) });
                }
                addInMenu.DropDownItems.Add(item);
            }
            addInMenu.Enabled = addInMenu.DropDownItems.Count > 0;
        }

        private void RefreshEdgeBar(Document doc)
        {
            var pages = ((AddIns)app.AddIns).Cast<AddIn>().SelectMany(a => a.Pages).Where(p => p.Document == doc).ToList();
            foreach (TabPage tab in edgeBar.TabPages.Cast<TabPage>().ToList())
            {
                if (!pages.Any(p => p.Panel.Parent == tab))
                {
                    tab.Controls.Clear();
                    edgeBar.TabPages.Remove(tab);
                }
            }
            foreach (var page in pages.Where(p => !(p.Panel.Parent is TabPage)))
            {
                var tab = new TabPage(string.IsNullOrEmpty(page.Tooltip) ? "Page" : page.Tooltip);
                tab.Controls.Add(page.Panel);
                edgeBar.TabPages.Add(tab);
            }
        }

        private void RefreshList(Document doc)
        {
            list.BeginUpdate();
            list.Items.Clear();
            if (doc != null)
            {
                Add("Document", doc.Name, doc.Type.ToString(), doc.FullName, null);
                var units = (UnitsOfMeasure)doc.UnitsOfMeasure;
                foreach (var v in ((Variables)doc.Variables).List)
                {
                    string shown = v.UnitsType == (int)SEF.UnitTypeConstants.igUnitDistance || v.UnitsType == (int)SEF.UnitTypeConstants.igUnitAngle ? Convert.ToString(units.FormatUnit(v.UnitsType, v.Value)) : v.Value.ToString(CultureInfo.CurrentCulture);
                    Add("Variable", v.Name, shown, v.Formula, v);
                }
                foreach (var set in ((PropertySets)doc.Properties).List)
                    foreach (var p in set.List.Where(p => !string.IsNullOrEmpty(Convert.ToString(p.Value))))
                        Add("Property", p.Name, Convert.ToString(p.Value, CultureInfo.CurrentCulture), set.Name, p);
                if (doc is PartBase part)
                    foreach (var m in part.ModelList.List)
                        foreach (var f in m.List) Add("Feature", f.Name, f.Kind + (f.Suppress ? " (suppressed)" : ""), f.SystemName, f);
                if (doc is AssemblyDocument asm)
                {
                    foreach (var o in asm.OccurrenceList.List) Add("Occurrence", o.Name, o.OccurrenceFileName, o.Visible ? "" : "hidden", o);
                    foreach (var r in asm.RelationList.List)
                        Add("Relation", r.Name, r.Kind + " " + r.Occurrence1 + " / " + r.Occurrence2,
                            string.Format(CultureInfo.CurrentCulture, "ratio {0}:{1} offset {2} {3}", r.RatioValue1, r.RatioValue2, r.Offset, string.Join(",", r.AttributeSets)), r);
                }
                if (doc is DraftDocument draft)
                    foreach (var g in draft.SheetGroupList.List)
                        foreach (var s in g.SheetList.List)
                            Add("Sheet", s.Name, string.Format(CultureInfo.CurrentCulture, "{0} × {1} mm", s.SheetSetup.SheetWidth * 1000, s.SheetSetup.SheetHeight * 1000), s.Content.Count + " items", s);
            }
            list.EndUpdate();
        }

        private void Add(string kind, string name, string value, string more, object tag)
        {
            list.Items.Add(new ListViewItem(new[] { kind, name, value, more }) { Tag = tag });
        }

        /// <summary>A right click on an occurrence selects it and shows the add-ins' menu for it (BuildMenu).</summary>
        private void ListMouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right) return;
            var hit = list.HitTest(e.Location).Item;
            var doc = Active;
            if (hit == null || doc == null) return;
            var selectSet = (SelectSet)doc.SelectSet;
            selectSet.RemoveAll();
            if (hit.Tag is Occurrence || hit.Tag is Feature || hit.Tag is Relation3d) selectSet.Add(hit.Tag);
            var context = new ContextMenuStrip();
            string catId = EnvironmentCatIds.For(doc.Type);
            foreach (var sink in app.ConnectionPoints.Sinks<SEF.ISEShortCutMenuEvents>())
            {
                Array strings = new string[0], ids = new int[0];
                try
                {
                    // Every right click in this stub sends the graphic-locate context, with the
                    // clicked row's object as the located item, whatever kind of row it is. Solid
                    // Edge also sends PathFinder contexts.
                    sink.BuildMenu(catId, SEF.ShortCutMenuContextConstants.seShortCutForGraphicLocate, hit.Tag, ref strings, ref ids);
                }
                catch (Exception ex)
                {
                    statusText.Text = ex.Message;
                    continue;
                }
                var owner = ((AddIns)app.AddIns).Cast<AddIn>().FirstOrDefault(a => a.Object == sink);
                int lower = strings?.GetLowerBound(0) ?? 0;
                for (int i = 0; strings != null && ids != null && i < Math.Min(strings.Length, ids.Length); i++)
                {
                    string text = Convert.ToString(strings.GetValue(lower + i));
                    int id = Convert.ToInt32(ids.GetValue(ids.GetLowerBound(0) + i));
                    if (string.IsNullOrEmpty(text)) continue;
                    context.Items.Add(text, null, (s, a) =>
                    {
                        if (owner != null) Guard(() => owner.RaiseCommand(id));
                        else Run(id);
                        RefreshAll();
                    });
                }
            }
            if (context.Items.Count > 0) context.Show(list, e.Location);
        }
    }
}
