/*
 * Builds one node of a bill-of-materials tree from Solid Edge documents and occurrences,
 * serialized with Json.NET. A root node is filled from the top document by InitByRootDoc, and
 * other nodes from an assembly occurrence by InitByOcc, which InitBySubOcc forwards to. Both read
 * part number and revision from the document's summary info, then copy the properties named in the
 * options. ParentItem and Children link the tree, but this class never fills them. GetPartKey and
 * GetParentChildKey build string keys from part number and revision.
 */
using Newtonsoft.Json;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace GardeFen.DesignConfigAddin
{
    public class BomItem
    {
        /// <summary>
        /// 父节点
        /// </summary>
        [JsonIgnore]
        public BomItem ParentItem = null;

        /// <summary>
        /// 父节点零件号
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public string ParentPartNumber { get; set; }

        /// <summary>
        /// 父节点版本
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public string ParentPartRevision { get; set; }

        /// <summary>
        /// 零件号，来自文档摘要信息的文档编号
        /// </summary>
        public string PartNumber { get; set; }

        /// <summary>
        /// 零件版本号，来自文档摘要信息的修订编号
        /// </summary>
        public string PartRevision { get; set; }

        /// <summary>
        /// 零件号加零件版本号
        /// </summary>
        [JsonIgnore]
        public string PartKey { get; set; }

        /// <summary>
        /// 名称，对子装配树此字段为文档名，对装配零件，此字段为Occurrence名称（2号原文件名，0、1号为原文件名，OCC_n）
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public string Occurrence { get; set; }

        /// <summary>
        /// 文件名，不包括路径部分，  套料特殊处理 00EJ17-3335-KY5-X26!pSupport.ipt
        /// </summary>
        public string FileName { get; set; }

        /// <summary>
        /// 文件完整路径
        /// </summary>
        public string FullPath { get; set; }

        /// <summary>
        /// 数量，隐含组件（前不含数量、-2数量及参考数量）为0
        /// </summary>
        public double Quantity { get; set; }

        /// <summary>
        /// 层级
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public int? Level { get; set; }

        /// <summary>
        /// 下级子节点(只有装配包含它)、需要配置设置BomDepth属性
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<BomItem> Children { get; set; }

        /// <summary>
        /// 【按配置设置】
        /// 属性值
        /// key对应属性名,区分大小写，
        /// value对应对应属性值，如果没有返回对应值为string.Empty，不允许为null值
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public Hashtable Properties { get; set; }
        public BomItem()
        {
            Children = new List<BomItem>();
            // The comparer makes lookups by property name ignore case. Because FillPropertiesByDoc
            // uses Add, two configured names differing only in case make Hashtable.Add throw an
            // ArgumentException.
            Properties = new Hashtable(StringComparer.CurrentCultureIgnoreCase);// 忽略大小比对
        }

        /// <summary>
        /// 构造根节点类
        /// </summary>
        /// <param name="rootDoc"></param>
        public void InitByRootDoc(SolidEdgeDocument rootDoc, BomOptions Options)
        {
            // The level is copied from the options, so Options._CurrLevel must already hold this
            // node's depth before the call.
            this.Level = Options._CurrLevel;
            this.FullPath = rootDoc.FullName;
            this.FileName = Path.GetFileName(FullPath);
            var summaryInfo = GetSummaryInfo(rootDoc);
            this.Occurrence = rootDoc.Name;

            this.PartRevision = summaryInfo.RevisionNumber;
            this.PartNumber = summaryInfo.DocumentNumber;
            // The root document always counts as exactly one.
            this.Quantity = 1;
            this.FillPropertiesByDoc(rootDoc, Options);
        }

        /// <summary>
        /// 构造非根节点类，获取Occurrence对应的文档、摘要信息和属性集
        /// </summary>
        /// <param name="occ"></param>
        public bool InitByOcc(Occurrence occ, BomOptions Options)
        {
            // Level is set before the BOM check, so a rejected occurrence still carries its level.
            this.Level = Options._CurrLevel;
            // Occurrences excluded from the BOM return false with only Level set, and the caller
            // should drop them.
            if (!occ.IncludeInBom)
                return false;
            this.Occurrence = occ.Name;
            this.FullPath = SolidEdgeUtil.GetFilenameFromOcc(occ);
            this.FileName = Path.GetFileName(FullPath);
            SolidEdgeDocument doc = (SolidEdgeDocument)occ.OccurrenceDocument;
            SummaryInfo summaryInfo = GetSummaryInfo(doc);
            this.PartRevision = summaryInfo.RevisionNumber;
            this.PartNumber = summaryInfo.DocumentNumber;
            if (string.IsNullOrEmpty(PartNumber))
            {
                // 套料特殊处理 00EJ17-3335-KY5-X26!pSupport.ipt
                if (occ.IsFamilyOfAssembly == true)
                {
                    // For a file name such as "A!B.par", the index is 1 and PartNumber becomes
                    // "B.par", extension included. A '!' at position 0 gives index 0 and is
                    // ignored.
                    int iIndex = FileName.IndexOf("!");
                    if (iIndex > 0)
                    {
                        PartNumber = FileName.Substring(iIndex + 1);
                    }
                }
            }

            if (string.IsNullOrEmpty(PartNumber))
            {
                // This is the fallback when neither the summary info nor the '!' rule gave a
                // number, e.g. "Bracket.par" becomes "Bracket".
                PartNumber = Path.GetFileNameWithoutExtension(FileName);
            }

            // When the occurrence has a nongraphic quantity, that value replaces the occurrence's
            // own quantity.
            this.Quantity = occ.HasNongraphicQuantity ? occ.NongraphicQuantity : occ.Quantity;

            FillPropertiesByDoc(doc, Options);
            return true;
        }

        public bool InitBySubOcc(SubOccurrence subocc, BomOptions Options)
        {
            return InitByOcc(subocc.ThisAsOccurrence, Options);
        }

        /// <summary>
        /// 读取文档摘要信息
        /// </summary>
        /// <param name="doc"></param>
        /// <returns></returns>
        private SummaryInfo GetSummaryInfo(SolidEdgeDocument doc)
        {
            return (SummaryInfo)doc.SummaryInfo;
        }

        private void FillPropertiesByDoc(SolidEdgeDocument doc, BomOptions Options)
        {
            // With no property names configured, Properties is set to null.
            // NullValueHandling.Ignore then leaves it out of the JSON.
            if (Options.PropertyNames == null || Options.PropertyNames.Count == 0)
            {
                this.Properties = null;
                return;
            }
            PropertySets propertySets = (PropertySets)doc.Properties;
            SolidEdge.Framework.Interop.Properties customProps = (SolidEdge.Framework.Interop.Properties)propertySets.Item("Custom");
            foreach (string propName in Options.PropertyNames)
            {
                // This stays string.Empty when the name matches no built-in alias and no custom
                // property is found.
                object propValue = string.Empty;
                // Upper-casing makes the built-in names match in any case. English and Italian
                // aliases map to the same summary field.
                switch (propName.ToUpperInvariant())
                {
                    case "DOCNUMBER":
                    case "DOCUMENTNUMBER":
                    case "NUMDOCUMENTO":
                    case "NUMERODOCUMENTO":
                        propValue = ((SummaryInfo)doc.SummaryInfo).DocumentNumber;
                        break;
                    case "AUTHOR":
                    case "AUTORE":
                        propValue = ((SummaryInfo)doc.SummaryInfo).Author;
                        break;
                    case "CATEGORY":
                    case "CATEGORIA":
                        propValue = ((SummaryInfo)doc.SummaryInfo).Category;
                        break;
                    case "TITLE":
                    case "TITOLO":
                        propValue = ((SummaryInfo)doc.SummaryInfo).Title;
                        break;
                    default:
                        Property prop = null;
                        // A failing lookup of a missing custom property is swallowed, so prop
                        // stays null and the empty default is kept.
                        try
                        {
                            prop = (Property)customProps.Item(propName);
                        }
                        catch { }
                        if (prop != null)
                        {
                            propValue = SolidEdgeUtil.GetPropValueObj(prop);
                        }
                        break;
                }

                // The key keeps the spelling from the options, not the upper-cased form used for
                // matching.
                this.Properties.Add(propName, propValue);
            }
        }

        /// <summary>
        /// The key joins the parent's and this item's number and revision. For example, parent
        /// "P100"/"A" and child "C200"/"B" give "P100A|C200B", and a node without a parent gives
        /// "|C200B".
        /// </summary>
        public string GetParentChildKey()
        {
            StringBuilder sb = new StringBuilder();
            if (ParentItem != null)
            {
                sb.Append(ParentItem.PartNumber).Append(ParentItem.PartRevision);
            }
            sb.Append("|").Append(PartNumber).Append(PartRevision);
            return sb.ToString();
        }
        /// <summary>
        /// The key concatenates number and revision with no separator, e.g. "C200" and "B" give
        /// "C200B". The PartKey property is not assigned by this method.
        /// </summary>
        public string GetPartKey()
        {
            return PartNumber + PartRevision;
        }
    }
}
