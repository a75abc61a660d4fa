using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace DrawingCompare
{
    /// <summary>
    /// Window messages for the host's context help. The user32 calls of the same names are not
    /// there under Mono, so the message number comes from a table of this process (numbers from
    /// 0xC000 up, as registered messages have) and the message is posted into the host window's
    /// queue through the WinForms driver.
    /// </summary>
    public static class HelpUtil
    {
        private static readonly Dictionary<string, uint> s_messages = new Dictionary<string, uint>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// The same name gives the same number for the life of the process.
        /// </summary>
        public static uint RegisterWindowMessage(string lpString)
        {
            lock (s_messages)
            {
                uint message;
                if (!s_messages.TryGetValue(lpString, out message))
                {
                    message = (uint)(0xC000 + s_messages.Count);
                    s_messages.Add(lpString, message);
                }
                return message;
            }
        }

        /// <summary>
        /// False when no window of this process has the handle.
        /// </summary>
        public static bool PostMessage(HandleRef hWnd, uint Msg, IntPtr wParam, IntPtr lParam)
        {
            if (hWnd.Handle == IntPtr.Zero || Control.FromHandle(hWnd.Handle) == null)
            {
                return false;
            }

            Type driver = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI");
            MethodInfo post = driver == null ? null : driver.GetMethods(BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public)
                .FirstOrDefault(m => m.Name == "PostMessage" && m.GetParameters().Length == 4 && m.GetParameters()[0].ParameterType == typeof(IntPtr));
            if (post == null)
            {
                return false;
            }

            Type msgType = post.GetParameters()[1].ParameterType;
            return (bool)post.Invoke(null, new object[] { hWnd.Handle, Enum.ToObject(msgType, (int)Msg), wParam, lParam });
        }
    }
}
