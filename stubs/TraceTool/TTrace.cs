// Stand-in for the TraceTool client (not served by NuGet): the called members only; each message goes to System.Diagnostics.Trace instead of the TraceTool viewer.
using System;
using System.Diagnostics;
using System.Reflection;

namespace TraceTool
{
    [Flags]
    public enum TraceDisplayFlags { ShowModifiers = 1, ShowClassInfo = 2, ShowFields = 4, ShowCustomAttributes = 8, ShowNonPublic = 16, ShowInheritedMembers = 32, ShowEvents = 64, ShowMethods = 128, ShowDoc = 256 }

    public static class TTrace
    {
        public static readonly TraceNode Debug = new TraceNode("Debug");
        public static readonly TraceNode Warning = new TraceNode("Warning");
        public static readonly TraceNode Error = new TraceNode("Error");
    }

    public class TraceNode
    {
        private readonly string m_sCategory;
        private int m_iIndent;

        public TraceNode(string category) { m_sCategory = category; }

        public void Send(string leftMsg) { Send(leftMsg, null); }

        public void Send(string leftMsg, string rightMsg)
        {
            Trace.WriteLine(new string(' ', m_iIndent * 2) + leftMsg + (string.IsNullOrEmpty(rightMsg) ? "" : "\t" + rightMsg), m_sCategory);
        }

        public void Indent(string leftMsg) { Indent(leftMsg, null); }

        public void Indent(string leftMsg, string rightMsg) { Send(leftMsg, rightMsg); m_iIndent++; }

        public void UnIndent(string leftMsg) { UnIndent(leftMsg, null); }

        public void UnIndent(string leftMsg, string rightMsg) { if (m_iIndent > 0) m_iIndent--; Send(leftMsg, rightMsg); }

        /// <summary>
        /// The color and colId arguments are ignored here, so only the text is written, unlike
        /// TraceTool, which also shows the message with that background color in the viewer.
        /// </summary>
        public void SendBackgroundColor(string leftMsg, int color, int colId) { Send(leftMsg); }

        public void SendObject(string leftMsg, object obj) { SendObject(leftMsg, obj, TraceDisplayFlags.ShowFields); }

        public void SendObject(string leftMsg, object obj, TraceDisplayFlags flags)
        {
            Send(leftMsg, obj == null ? "null" : obj.GetType().FullName);
            if (obj == null || (flags & TraceDisplayFlags.ShowFields) == 0) return;
            foreach (FieldInfo f in obj.GetType().GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
                Send("  " + f.Name, Convert.ToString(f.GetValue(obj)));
        }

        public void SendCaller(string leftMsg, int level) { Send(leftMsg, new StackTrace(level, false).GetFrame(0)?.GetMethod()?.Name); }

        public void SendStack(string leftMsg, int level) { Send(leftMsg, new StackTrace(level, false).ToString()); }
    }
}
