using System.Collections.Generic;

using WeltaRia;
namespace WeltaRia
{
    /// <summary>
    /// Static trace helpers for the three interface types; each call is a no-op unless the object
    /// has a ParadigmPlusAppConfig whose Trace flag is true.
    /// </summary>
    public class InterfaceTraceHelper
    {
        public InterfaceTraceHelper()
        {
        }

        #region Tracing Assistance Functions
        /// <summary>
        /// If the Interface is in Trace=true mode use this to add a debug trace point using common settings. 
        /// </summary>
        public static void AddDebugTrace(MIREVELCommon w, string Name)
        {
            // Null object, null config or Trace off all fall through silently, so callers can
            // trace without guarding.
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        // Indent opens a nested trace block; pair each AddDebugTrace with an
                        // EndDebugTrace under the same config, or later output stays indented.
                        TraceTool.TTrace.Debug.Indent(Name);
                        // The depth of 2 is passed on to the trace library with the caller and
                        // stack requests below.
                        if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).TraceShowCaller == true)
                            TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                        if (((ParadigmPlusAppConfig)w.ParadigmPlusAppConfig).TraceShowStack == true)
                            TraceTool.TTrace.Debug.SendStack("Stack", 2);
                    }
        }
        /// <summary>
        /// If the Interface is in Trace=true mode use this to dump an object as part of a debug trace.  
        /// </summary>
        public static void SendDebugObject(MIREVELCommon w, string Message, object data)
        {
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        // Sends only when tracing is on; data is handed to the trace library as
                        // given.
                        TraceTool.TTrace.Debug.SendObject(Message, data);   
                    }
        }
        /// <summary>
        /// If the Interface is in Trace=true mode use this to end a debug trace.  
        /// </summary>
        public static void EndDebugTrace(MIREVELCommon w)
        {
            // Closes the block opened by AddDebugTrace. If Trace is switched off between the two
            // calls, the UnIndent is skipped and the indent level stays raised.
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        TraceTool.TTrace.Debug.UnIndent("End");  
                    }
        }

        /// <summary>
        /// If the Interface is in Trace=true mode use this to add a debug trace point using common settings. 
        /// </summary>
        public static void AddDebugTrace(MIREVELLibrary w, string Name)
        {
            // Same rules as the MIREVELCommon overload: any null or Trace off means nothing is sent.
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        // Each Indent here needs a matching EndDebugTrace for this object.
                        TraceTool.TTrace.Debug.Indent(Name);
                        if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).TraceShowCaller == true)
                            TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                        if (((ParadigmPlusAppConfig)w.ParadigmPlusAppConfig).TraceShowStack == true)
                            TraceTool.TTrace.Debug.SendStack("Stack", 2);
                    }
        }
        /// <summary>
        /// If the Interface is in Trace=true mode use this to dump an object as part of a debug trace.  
        /// </summary>
        public static void SendDebugObject(MIREVELLibrary w, string Message, object data)
        {
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        TraceTool.TTrace.Debug.SendObject(Message, data);   
                    }
        }
        /// <summary>
        /// If the Interface is in Trace=true mode use this to end a debug trace.  
        /// </summary>
        public static void EndDebugTrace(MIREVELLibrary w)
        {
            // Closes the block opened by the matching AddDebugTrace overload.
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        TraceTool.TTrace.Debug.UnIndent("End");  
                    }
        }


        /// <summary>
        /// If the Interface is in Trace=true mode use this to add a debug trace point using common settings. 
        /// </summary>
        public static void AddDebugTrace(MIREVELWrapping w, string Name)
        {
            // Same rules as the other overloads, for MIREVELWrapping.
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        // Each Indent here needs a matching EndDebugTrace for this object.
                        TraceTool.TTrace.Debug.Indent(Name);
                        if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).TraceShowCaller == true)
                            TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                        if (((ParadigmPlusAppConfig)w.ParadigmPlusAppConfig).TraceShowStack == true)
                            TraceTool.TTrace.Debug.SendStack("Stack", 2);
                    }
        }
        /// <summary>
        /// If the Interface is in Trace=true mode use this to dump an object as part of a debug trace.  
        /// </summary>
        public static void SendDebugObject(MIREVELWrapping w, string Message, object data)
        {
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        TraceTool.TTrace.Debug.SendObject(Message, data);   
                    }
        }
        /// <summary>
        /// If the Interface is in Trace=true mode use this to end a debug trace.  
        /// </summary>
        public static void EndDebugTrace(MIREVELWrapping w)
        {
            // Closes the block opened by the matching AddDebugTrace overload.
            if (w != null)
                if (w.ParadigmPlusAppConfig != null)
                    if (((ParadigmPlusAppConfig)(w.ParadigmPlusAppConfig)).Trace == true)
                    {
                        TraceTool.TTrace.Debug.UnIndent("End");  
                    }
        }
        #endregion

    }
}
