/*
 * Field-only attribute that stores one key string in its public key field.
 */
using System;

namespace GardeFen.DesignConfigAddin.Attributes
{
    [AttributeUsage(AttributeTargets.Field)]
    public class LanguageKeyAttribute : System.Attribute
    {
        public string key;

        public LanguageKeyAttribute(string key)
        {
            this.key = key;
        }
    }
}
