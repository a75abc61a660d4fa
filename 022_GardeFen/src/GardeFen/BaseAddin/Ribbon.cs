/*
 * Records what an add-in puts on the host's ribbons. The controller creates one Ribbon per
 * environment category on demand. Each ribbon holds tabs, and groups hold controls that carry a
 * command id and a link back to their group. The objects only record the layout; nothing here
 * calls the host.
 */
namespace GardeFen.BaseAddin
{
    using System;
    using System.Collections.Generic;

    /// <summary>Hands an add-in the ribbon of an environment when the host connects it.</summary>
    public class RibbonController
    {
        private readonly Dictionary<Guid, Ribbon> _ribbons = new Dictionary<Guid, Ribbon>();

        public RibbonController(SolidEdgeAddIn addIn)
        {
            AddIn = addIn;
        }

        public SolidEdgeAddIn AddIn { get; }

        /// <summary>
        /// Returns the same Ribbon for a category on every call, so a later OnCreateRibbon call for
        /// that environment sees the tabs added before.
        /// </summary>
        public Ribbon GetRibbon(Guid environmentCategory)
        {
            Ribbon ribbon;
            if (!_ribbons.TryGetValue(environmentCategory, out ribbon))
                _ribbons[environmentCategory] = ribbon = new Ribbon(environmentCategory);
            return ribbon;
        }
    }

    /// <summary>The tabs an add-in adds to one environment's ribbon.</summary>
    public class Ribbon
    {
        private readonly List<RibbonTab> _tabs = new List<RibbonTab>();

        public Ribbon(Guid environmentCategory)
        {
            EnvironmentCategory = environmentCategory;
        }

        public Guid EnvironmentCategory { get; }

        public IEnumerable<RibbonTab> Tabs => _tabs;

        /// <summary>
        /// There is no check for an existing tab of the same name; calling twice with one name adds
        /// two tabs.
        /// </summary>
        public RibbonTab AddTab(string name)
        {
            var tab = new RibbonTab(this, name);
            _tabs.Add(tab);
            return tab;
        }
    }

    public class RibbonGroup
    {
        private readonly List<RibbonControl> _controls = new List<RibbonControl>();

        internal RibbonGroup(RibbonTab tab, string name)
        {
            Tab = tab;
            Name = name;
        }

        public RibbonTab Tab { get; }

        public string Name { get; }

        public IEnumerable<RibbonControl> Controls => _controls;

        public T Add<T>(T control) where T : RibbonControl
        {
            // The group is set before the control is listed; a control added to a second group
            // keeps only the last one as its Group but stays listed in both.
            control.Group = this;
            _controls.Add(control);
            return control;
        }
    }

    /// <summary>A control of a ribbon group bound to one of the add-in's commands.</summary>
    public abstract class RibbonControl
    {
        protected RibbonControl(int commandId, string label)
        {
            CommandId = commandId;
            Label = label;
        }

        public RibbonGroup Group { get; internal set; }
        public int CommandId { get; }
        public string Label { get; set; }
        /// <summary>
        /// Controls start enabled; check boxes and radio buttons start unchecked.
        /// </summary>
        public bool Enabled { get; set; } = true;
    }

    public class RibbonButton : RibbonControl
    {
        public RibbonButton(int commandId, string label) : base(commandId, label) { }
    }

    public class RibbonCheckBox : RibbonControl
    {
        public RibbonCheckBox(int commandId, string label) : base(commandId, label) { }
        public bool Checked { get; set; }
    }

    public class RibbonRadioButton : RibbonControl
    {
        public RibbonRadioButton(int commandId, string label) : base(commandId, label) { }
        public bool Checked { get; set; }
    }
}
