using System;
using System.Collections.Generic;
using System.Linq;
using GardeFen.DesignConfigAddin;
using SolidEdge.Assembly.Interop;

namespace GardeFen.Managers
{
    internal class BomManager
    {
        private BomOptions _options;

        /// <summary>
        /// A null options argument falls back to BomOptions.Default.
        /// </summary>
        public BomManager(BomOptions Options)
        {
            _options = (Options != null) ? Options : BomOptions.Default;
        }

        /// <summary>
        /// Every mode but BomTree clears the Children of the tree read here, so the tree cannot be
        /// reused afterwards.
        /// </summary>
        public BomItem[] ReadBOM(AssemblyDocument asmDoc)
        {

            BomItem rootBOM = SolidEdgeUtil.ReadBOM(asmDoc, _options);

            switch (_options.BomMode)
            {
                case E_BOM_Mode.BomTree:
                    return new BomItem[] { rootBOM };

                case E_BOM_Mode.BomList:
                    return FlatBOM(rootBOM);

                case E_BOM_Mode.Atomic:
                    return AtomicParts(rootBOM, false);

                case E_BOM_Mode.PartList:
                    return AtomicParts(rootBOM, true);

                default:
                    throw new ArgumentException("Invalid BOM Type");
            }

        }

        // all Subassemblies will be converted to flat parts (or assemblies) (Also: Doc-Preview)
        private BomItem[] FlatBOM(BomItem rootBOM)
        {
            // the itemlist will contain all flatted items
            Dictionary<String, BomItem> bomItems = new Dictionary<string, BomItem>(1024);

            // the rootBOM is also a part or an assembly - add it to the list
            bomItems.Add(rootBOM.GetParentChildKey(), rootBOM);

            // disassemle the BOM to a flat list
            _TraverseBOM(bomItems, rootBOM);

            rootBOM.Children = null;

            // if no errors occured in the disassembling process return all top level children
            return bomItems.Values.ToArray();
        }

        /// <summary>
        /// Keyed by parent-child key, the same item under the same parent merges by adding its own
        /// quantity, not multiplied by parent quantities. A repeated key is not descended into
        /// again. Children is cleared only after the recursion that enumerates it, and every item
        /// needs a non-null Children collection.
        /// </summary>
        private void _TraverseBOM(Dictionary<String, BomItem> bomDict, BomItem bomItem)
        {
            foreach (BomItem child in bomItem.Children)
            {
                String key = child.GetParentChildKey();
                if (bomDict.ContainsKey(key))
                {
                    bomDict[key].Quantity = bomDict[key].Quantity + child.Quantity;
                }
                else
                {
                    bomDict.Add(key, child);
                    _TraverseBOM(bomDict, child);
                    child.Children = null;
                }

            }
        }

        // atomic BOM consists of every part and every subassembly
        // all atoms are generated under the root node

        private BomItem[] AtomicParts(BomItem rootBOM, bool PartsOnly)
        {
            // the itemlist will contain all atomic items
            Dictionary<String, BomItem> bomItems = new Dictionary<string, BomItem>(1024);

            // the rootBOM is also a part or an assembly - add it to the list
            if (!PartsOnly) bomItems.Add(rootBOM.GetPartKey(), rootBOM);

            // disassemle the BOM to an atomic list
            _CollectSubparts(bomItems, rootBOM, PartsOnly);

            rootBOM.Children = null;

            // if no errors occured in the disassembling process return all top level children
            return bomItems.Values.ToArray();
        }

        private void _CollectSubparts(Dictionary<String, BomItem> bomDict, BomItem bomItem, Boolean PartsOnly)
        {
            foreach (BomItem child in bomItem.Children)
            {
                // Recursion comes first because the child's own call still reads child.Children.
                // ParentItem is kept because AggregateQty walks it.
                _CollectSubparts(bomDict, child, PartsOnly);
                child.Children = null;
                // Parent fields are cleared because a merged entry can stand for occurrences under
                // several parents.
                child.ParentPartNumber = null;
                child.ParentPartRevision = null;
                child.Occurrence = null;
            }

            // ignore subassemblies as only parts are needed for partslist
            if (PartsOnly && bomItem.Children.Count > 0) return;

            // determine the atomic key which consits of partnumber, partrev and title
            String key = bomItem.GetPartKey();
            // The same part key from any branch merges into one entry that sums the multiplied
            // quantities.
            Double qty = AggregateQty(bomItem);
            bomItem.Level = null;

            if (!bomDict.ContainsKey(key))
            {
                bomItem.Quantity = qty;
                bomDict.Add(key, bomItem);
            }
            else if (!ReferenceEquals(bomDict[key], bomItem))
            {
                bomDict[key].Quantity = bomDict[key].Quantity + qty;
            }
        }

        // determine the corrected quantity of the leaf part
        // all parent quantities must be multipied with qty of leaf item 

        private Double AggregateQty(BomItem item)
        {
            // Multiplies the item's quantity by every ancestor's, root included. Example: 2 per
            // subassembly, subassembly 3 per root, root 1, gives 6.
            Double qty = item.Quantity;

            while (item.ParentItem != null)
            {
                item = item.ParentItem;
                qty = qty * item.Quantity;
            }

            return qty;
        }

    }
}
