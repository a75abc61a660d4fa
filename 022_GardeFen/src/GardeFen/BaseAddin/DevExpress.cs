using System;

namespace GardeFen.BaseAddin
{
    [AttributeUsage(AttributeTargets.Class, Inherited = false, AllowMultiple = true)]
    public class AddInImplementedCategoryAttribute : Attribute
    {
        /// <summary>
        /// A malformed string throws FormatException from the Guid constructor at attribute read
        /// time.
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
            // An unknown culture name throws CultureNotFoundException when the attribute is
            // instantiated by reflection.
            this.Value = new System.Globalization.CultureInfo(culture);
        }

        public System.Globalization.CultureInfo Value { get; private set; }
    }
}
