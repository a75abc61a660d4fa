/*
 * Supplies the document-status enum and the numeric property identifiers for the summary,
 * document-summary, extended-summary, project and mechanical-modeling property sets.
 * PropertySet.GetPropertyId maps display names to these fields, while PropertySet.GetPropertyName
 * switches on literal numbers that have to be kept equal to them by hand. PropertySets.Status
 * writes a DocumentStatus into the extended-summary Status id as an integer and parses it back
 * from that value.
 */
using System;

namespace WelvaTix.StructuredStorage
{
    /// <summary>
    /// Values count up implicitly from each explicit start, giving 1 to 22 and then 25 to 27. The
    /// values 0, 23 and 24 have no name, and Unknown is -1. PropertySets.Status stores a member as
    /// its int, so renumbering changes how stored values are read back.
    /// </summary>
    public enum DocumentStatus
    {
        /// <summary>
        /// UnderReview = 5 matches the implicit count, so Pending is 6, Draft 7 and Accepted 10.
        /// </summary>
        Original = 1, Approved, Preliminary, Final, UnderReview =
            5, Pending, Draft, Confidential, Proposed, Accepted,
        Archive = 11, Released, ForInformation, ForReference,
        InRevision, ForReview, InProgress, DesignIntentOnly,
        MasterDocument, Virtual, InLearning, Tested,
        /// <summary>
        /// Obsolete jumps to 25, making Superseded 26 and IncompleteFinished 27.
        /// </summary>
        Obsolete = 25, Superseded, IncompleteFinished, Unknown = -1
    }

    /// <summary>
    /// These ids are static ints assigned in a static constructor, not constants. They therefore
    /// cannot be used as switch case labels, and GetPropertyName repeats their values as literals.
    /// </summary>
    public static class SummaryInfoIds
    {
        public static int AppName;
        public static int Author;
        public static int CharCount;
        public static int Comments;
        public static int Created;
        public static int EditTime;
        public static int Keywords;
        public static int LastAuthor;
        public static int LastPrinted;
        public static int LastSaved;
        public static int PageCount;
        public static int RevNumber;
        public static int Security;
        public static int Subject;
        public static int Template;
        public static int Thumbnail;
        public static int Title;
        public static int WordCount;

        static SummaryInfoIds()
        {
            AppName = 0x12;
            Author = 4;
            CharCount = 0x10;
            Comments = 6;
            Created = 12;
            EditTime = 10;
            Keywords = 5;
            LastAuthor = 8;
            LastPrinted = 11;
            LastSaved = 13;
            PageCount = 14;
            RevNumber = 9;
            Security = 0x13;
            Subject = 3;
            Template = 7;
            Thumbnail = 0x11;
            Title = 2;
            WordCount = 15;
        }
    }

    /// <summary>
    /// Ids 2 through 16 each appear once here, and GetPropertyName's DocumentSummaryInformation
    /// switch mirrors them one for one.
    /// </summary>
    public static class DocumentSummaryInfoIds
    {
        public static int ByteCount;
        public static int Category;
        public static int Company;
        public static int DocParts;
        public static int HeadingPair;
        public static int HiddenCount;
        public static int LineCount;
        public static int LinksDirty;
        public static int Manager;
        public static int MMClipCount;
        public static int NoteCount;
        public static int ParCount;
        public static int PresFormat;
        public static int Scale;
        public static int SlideCount;

        static DocumentSummaryInfoIds()
        {
            ByteCount = 4;
            Category = 2;
            Company = 15;
            DocParts = 13;
            HeadingPair = 12;
            HiddenCount = 9;
            LineCount = 5;
            LinksDirty = 0x10;
            Manager = 14;
            MMClipCount = 10;
            NoteCount = 8;
            ParCount = 6;
            PresFormat = 3;
            Scale = 11;
            SlideCount = 7;
        }
    }

    /// <summary>
    /// Only six ids are defined, and they are not contiguous: 2, 6, 7, 8, 9 and 14.
    /// </summary>
    public static class ExtendedSummaryInfoIds
    {
        public static int CreationLocale;
        public static int DocumentID;
        public static int Hardware;
        public static int NameOfSavingApplication;
        public static int Status;
        public static int Username;

        static ExtendedSummaryInfoIds()
        {
            CreationLocale = 9;
            DocumentID = 6;
            Hardware = 14;
            NameOfSavingApplication = 2;
            Status = 7;
            Username = 8;
        }
    }

    public static class ProjectInfoIds
    {
        public static int DocumentNumber;
        public static int ProjectName;
        public static int Revision;

        static ProjectInfoIds()
        {
            DocumentNumber = 2;
            Revision = 3;
            ProjectName = 4;
        }

    }

    /// <summary>
    /// Material is set by a field initializer rather than a static constructor, and GetPropertyName
    /// compares against it with an if.
    /// </summary>
    public static class MechanicalModelingIds
    {
        public static int Material = 0x03;
    }

}
