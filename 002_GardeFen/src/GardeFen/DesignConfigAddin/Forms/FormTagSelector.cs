/*
 * Lets the user check tags from a fixed list of definition strings and returns the checked tags
 * joined into one string. ShowModal parses each definition into a TagItem, pre-checks those found
 * in the incoming string, and shows them in FormValuePicker.ShowValuePickerMulti2Col with tag and
 * description columns. Matching also stores in each TagItem the exact text to emit, so a value tag
 * keeps its current value.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Linq;
using System.Web.UI;

namespace GardeFen.DesignConfigAddin.Forms
{
	// 미리 정의된 텍스트 또는 출력설정 태그고 조합하여 선택하고 텍스트복사하는 기능
	internal class FormTagSelector : FormValuePicker
	{
		private IWin32Window _owner;
		private ImageList _imgList;
		List<string> _TagDefinitions;
		public FormTagSelector(IWin32Window owner, ImageList imgList, string[] TagDefinitions)
		{
			_owner = owner;
			_imgList = imgList;
			_TagDefinitions = new List<string>(TagDefinitions);
		}

		public DialogResult ShowModal(string caption, ref string refTags)
		{
			string strInput = refTags ?? string.Empty;
			var AllTags = new List<TagItem>();
			var selTags = new List<TagItem>();
			_TagDefinitions.ForEach((tDef) =>
				AllTags.Add(TagItem.FromString(tDef))
			);
			// ToList runs HasThisTag, which sets OrigTag, for every item before the dialog opens.
			selTags = AllTags.Where((tag) => tag.HasThisTag(strInput)).ToList();
			var commands = FormValuePicker.ShowValuePickerMulti2Col(_owner, null, caption, _imgList, AllTags, selTags, "Tag", CommonStrings.Tags, "Desc", CommonStrings.Description,
				tag => "TAG", null, null, null, null);
			if (commands == null) return DialogResult.Cancel;
			else
			{
				// Checked tags are joined with no separator; an item parsed without '--' or ')'
				// has a null OrigTag and adds nothing.
				var tagStr = string.Empty;
				commands.ForEach(tag=>
					{
						tagStr += tag.OrigTag;
					});
				refTags = tagStr;
				return DialogResult.OK;
			}
		}

		private void InitializeComponent()
		{
			this.SuspendLayout();
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.ClientSize = new System.Drawing.Size(379, 256);
			this.KeyPreview = false;
			this.Margin = new System.Windows.Forms.Padding(2, 2, 2, 2);
			this.MinimumSize = new System.Drawing.Size(133, 144);
			this.Name = "FormTagSelector";
			this.Padding = new System.Windows.Forms.Padding(1, 1, 1, 1);
			this.ResumeLayout(false);
		}

		public class TagItem
		{
			public string Tag;
			public string Desc;
			public string OrigTag;
			/// <summary>
			/// '(W=10) width' splits at ')' into Tag '(W=10)' and Desc 'width'; '--' is tried
			/// first, and only the first two split pieces are used.
			/// </summary>
			public static TagItem FromString(string tagString)
			{
				var retVal = new TagItem() { Desc = tagString };
				if (tagString.Contains("--"))
				{
					var splitString = new string[] { "--" };
					retVal.Tag = tagString.Split(splitString, StringSplitOptions.None)[0].Trim();
					retVal.Desc = tagString.Split(splitString, StringSplitOptions.None)[1].Trim();
					retVal.OrigTag = retVal.Tag;
					return retVal;
				}
				else if (tagString.Contains(")"))
				{
					var splitString = new string[] { ")" };
					retVal.Tag = tagString.Split(splitString, StringSplitOptions.None)[0].Trim() + ")";
					retVal.Desc = tagString.Split(splitString, StringSplitOptions.None)[1].Trim();
					retVal.OrigTag = retVal.Tag;
					return retVal;
				}
				return retVal;
			}
			public bool IsValueTag { get { return Tag != null && Tag.Contains("="); } }
			public string ValueTag { get { return Tag.Split('=')[0].Trim('=') + "="; } }

			public bool HasThisTag(string tagStr)
			{
				if (IsValueTag)
				{
					var ValueStr = TagsUtil.DecodeTagInString(tagStr, ValueTag);
					if (!string.IsNullOrEmpty(ValueStr))
					{
						OrigTag = $"{ValueTag}{ValueStr})";
						return true;
					}
				}else if(Tag != null && TagsUtil.IsTagInString(tagStr, Tag))
				{
					OrigTag =Tag;
					return true;
				}
				return false;
			}
		}
	}
}
