/*
 * Static helpers that send debug messages to the TraceTool viewer. They act only when a config is
 * given, tracing is on and the trace level is Debug; otherwise every call does nothing.
 */
using WeltaRia;
using System.Runtime.CompilerServices;
using TraceTool;

namespace WeltaRia.Data
{
    public class DataAccessTraceHelper
    {
        /// <summary>
        /// Opens an indented trace block named by the prefix plus the calling member's name, adding
        /// caller and stack when the config asks for them. Each call should be paired with
        /// EndDebugTrace so the indentation returns to its level.
        /// </summary>
        public static void AddDebugTrace(ParadigmPlusAppConfig AppConfig, string prefix, [CallerMemberName] string Name = "")
        {
            if (AppConfig != null && AppConfig.Trace && AppConfig.TraceLevel == TraceLevels.Debug)
            {
                TTrace.Debug.Indent(prefix + Name);
                if (AppConfig.TraceShowCaller)
                    TTrace.Debug.SendCaller("Caller", 2);
                if (AppConfig.TraceShowStack)
                    TTrace.Debug.SendStack("Stack", 2);
            }
        }

        public static void SendDebugObject(ParadigmPlusAppConfig AppConfig, string Message, object data)
        {
            if (AppConfig != null && AppConfig.Trace && AppConfig.TraceLevel == TraceLevels.Debug)
            {
                TTrace.Debug.SendObject(Message, data);
            }
        }

        public static void EndDebugTrace(ParadigmPlusAppConfig AppConfig)
        {
            if (AppConfig != null && AppConfig.Trace && AppConfig.TraceLevel == TraceLevels.Debug)
            {
                TTrace.Debug.UnIndent("End");
            }
        }
    }
}
