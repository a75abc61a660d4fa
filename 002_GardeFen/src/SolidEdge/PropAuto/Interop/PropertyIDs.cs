/*
 * Numeric ids for the properties that get_PropertyByID takes. The values repeat from one group
 * prefix to the next, so an id only names a property within its own property set.
 */
using System.Runtime.InteropServices;

namespace SolidEdge.PropAuto.Interop
{
  public enum PropertyIDs
  {
    igSumInfoTitle = 2,
    igSumInfoSubject = 3,
    igSumInfoAuthor = 4,
    igSumInfoKeyWords = 5,
    igSumInfoComments = 6,
    igSumInfoTemplate = 7,
    igSumInfoLastAuthor = 8,
    igSumInfoRevNumber = 9,
    igSumInfoEditTime = 10,
    igSumInfoLastPrinted = 11,
    igSumInfoCreateTime = 12,
    igSumInfoLastSave = 13,
    igSumInfoPageCount = 14,
    igSumInfoWordCount = 15,
    igSumInfoCharCount = 16,
    igSumInfoAppName = 18,
    igSumInfoDocSecurity = 19,
    /// <summary>
    /// These reuse the same numbers as the igSumInfo group (2 appears in both). Enum.ToString or
    /// parsing by value can therefore return a member from a different group, and the id only works
    /// against the property set it belongs to.
    /// </summary>
    igDocSumInfoCategory = 2,
    igDocSumInfoFormat = 3,
    igDocSumInfoBytes = 4,
    igDocSumInfoLines = 5,
    igDocSumInfoParagraphs = 6,
    igDocSumInfoSlides = 7,
    igDocSumInfoNotes = 8,
    igDocSumInfoHiddenSlides = 9,
    igDocSumInfoMMClips = 10,
    igDocSumInfoManager = 14,
    igDocSumInfoCompany = 15,
    igExtSumInfoSavingApp = 2,
    igExtSumInfoFileSize = 3,
    igExtSumInfoSheetCount = 4,
    igExtSumInfoObjectCount = 5,
    igExtSumInfoStatus = 7,
    igExtSumInfoUserName = 8,
    igExtSumInfoCreationLocale = 9,
    igExtSumInfoHardwarePart = 14,
    igProjInfoDocNum = 2,
    igProjInfoRevision = 3,
    igProjInfoProjectName = 4,
    igMechModelingMaterial = 3,
  }
}
