/*
 * Exception holding a caller-supplied text, which the overridden Message returns instead of the
 * base message.
 */
using System;

namespace DrawingCompare
{
    [Serializable]
    public class DrawingCompareException : Exception
    {
        private string m_message;

        public DrawingCompareException(string errorMessage)
        {
            m_message = errorMessage;
        }

        public override string Message
        {
            get
            {
                return m_message;
            }
        }
    }
}
