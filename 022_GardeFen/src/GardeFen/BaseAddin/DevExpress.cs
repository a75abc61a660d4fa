/*
 * Defines two class-level attributes that are each repeatable on a class and not inherited by
 * subclasses. They carry a GUID category and a culture as typed values.
 */
using System;

namespace GardeFen.BaseAddin
{
    [AttributeUsage(AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
    public class AddInImplementedCategoryAttribute : Attribute
    {
        /// <summary>
        /// The Guid constructor parses the string, so a malformed string throws before the
        /// attribute exists.
        /// </summary>
        public AddInImplementedCategoryAttribute(string guid) : this(new System.Guid(guid))
        {
        }

        public AddInImplementedCategoryAttribute(System.Guid guid)
        {
            this.Value = guid;
        }

        public System.Guid Value { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
    public sealed class AddInCultureAttribute : Attribute
    {
        public AddInCultureAttribute(string culture)
        {
            // A name the runtime does not know (such as "en-EN" on Mono) falls back to the
            // culture of its language part.
            try
            {
                this.Value = new System.Globalization.CultureInfo(culture);
            }
            catch (System.Globalization.CultureNotFoundException)
            {
                // For "de-XX" the retry uses "de". A name with no hyphen is retried unchanged, and
                // that second exception is not caught.
                this.Value = new System.Globalization.CultureInfo(culture.Split('-')[0]);
            }
        }

        public System.Globalization.CultureInfo Value { get; private set; }
    }
}
