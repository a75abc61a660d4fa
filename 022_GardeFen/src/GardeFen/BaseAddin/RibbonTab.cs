/*
 * Holds one named tab of a ribbon and the groups added to it, kept in insertion order. AddGroup
 * links each new group to this tab. Controls walks every group's controls in turn, and Buttons,
 * CheckBoxes and RadioButtons filter that sequence by type. All of these are lazy iterators that
 * read the current lists each time they are enumerated.
 */
namespace GardeFen.BaseAddin
{
    using System.Collections.Generic;
    using System.Linq;

    public class RibbonTab
    {
        private readonly Ribbon _ribbon;
        private readonly string _name;

        private readonly List<RibbonGroup> _groups = new List<RibbonGroup>();

        internal RibbonTab(Ribbon ribbon, string name)
        {
            _ribbon = ribbon;
            _name = name;
        }

        public RibbonGroup AddGroup(string name)
        {
            // The group gets this tab as its owner. Names are not checked, so two groups may share
            // one.
            RibbonGroup group = new RibbonGroup(this, name);
            _groups.Add(group);
            return group;
        }

        public Ribbon Ribbon
        {
            get { return _ribbon; }
        }

        public string Name
        {
            get { return _name; }
        }

        public IEnumerable<RibbonButton> Buttons
        {
            get
            {
                foreach (RibbonButton button in Controls.OfType<RibbonButton>())
                    yield return button;
                yield break;
            }
        }

        public IEnumerable<RibbonCheckBox> CheckBoxes
        {
            get
            {
                foreach (RibbonCheckBox checkBox in Controls.OfType<RibbonCheckBox>())
                    yield return checkBox;
                yield break;
            }
        }

        public IEnumerable<RibbonControl> Controls
        {
            get
            {
                foreach (RibbonGroup group in Groups)
                {
                    foreach (RibbonControl control in group.Controls)
                    {
                        yield return control;
                    }
                }
                yield break;
            }
        }

        /// <summary>
        /// Yields from the private list instead of returning it, so callers cannot cast it back and
        /// add groups. Calling AddGroup during this enumeration makes the List enumerator throw.
        /// </summary>
        public IEnumerable<RibbonGroup> Groups
        {
            get
            {
                foreach (RibbonGroup group in _groups)
                    yield return group;
                yield break;
            }
        }

        public IEnumerable<RibbonRadioButton> RadioButtons
        {
            get
            {
                foreach (RibbonRadioButton radioButton in Controls.OfType<RibbonRadioButton>())
                    yield return radioButton;
                yield break;
            }
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
