using System;

namespace GardeFen.DesignConfigAddin.Attributes
{
    /// <summary>
    /// Windows locale id (LCID) of the tagged enum field; LanguageManager.GetLocaleIdFromEnum reads it.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field)]
    public class LocaleIdAttribute : System.Attribute
    {
        public int lcid;

        public LocaleIdAttribute(int lcid)
        {
            this.lcid = lcid;
        }
    }
}
