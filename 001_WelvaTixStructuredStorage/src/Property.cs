/*
 * Holds one property's id, name, type and value as handed over by its owning PropertySet. The only
 * write path is the Value setter, which passes the new value to the parent set through Add_ before
 * updating the local copy.
 */
using System;
using System.Diagnostics;

namespace WelvaTix.StructuredStorage
{
    /// <summary>
    /// One property: the accessors expose the stored fields; setting Value writes it to the set.
    /// </summary>
    public sealed class Property : IDisposable
    {
        int m_id;
        string m_name;
        object m_value;

        /// <summary>
        /// Back-reference to the owning set; it is both the write target for Value and what Parent
        /// returns.
        /// </summary>
        PropertySet m_parent;
        PropertyType m_type;

        internal Property(PropertySet parent, int id, string name, object value, PropertyType type)
        {
            this.m_parent = parent;
            this.m_id = id;
            this.m_name = name;
            this.m_value = value;
            this.m_type = type;
        }

        public object Value
        {
            get
            {
                return this.m_value;
            }
            set
            {
                // The parent is written first, so if Add_ throws, the cached value keeps its old
                // content.
                this.m_parent.Add_(this.m_id, value);
                this.m_value = value;
            }
        }

        public string Name
        {
            get
            {
                // The assertion runs only in debug builds; a release build returns a null name
                // unchecked.
                Debug.Assert(this.m_name != null, "Property name is null");
                return this.m_name;
            }
        }

        public PropertySet Parent
        {
            get
            {
                return this.m_parent;
            }
        }

        public PropertyType Type
        {
            get
            {
                return this.m_type;
            }
        }

        public int Id
        {
            get
            {
                return this.m_id;
            }
        }

        protected void Dispose(bool disposing)
        {
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

    }
}
