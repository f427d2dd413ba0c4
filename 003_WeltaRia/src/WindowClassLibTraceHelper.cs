/*
 * Static helpers forward tracing to TraceTool's Debug channel, but only when the owning object's
 * application configuration has Trace switched on. Each owner type has its own three methods:
 * AddDebugTrace opens an indented block under a name and can add caller and stack details,
 * SendDebugObject sends one object, and EndDebugTrace closes the block with an "End" line. The
 * overloads differ only in how they reach the configuration. Window groups, engines, apps,
 * patterns and parametric objects hold it directly, windowsets go through ParentWindowGroup, and
 * windows go through ParentWindowset and then ParentWindowGroup. Any null link in that chain turns
 * the call into a no-op.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using TraceTool;

namespace WeltaRia
{
    /// <summary>
    /// Every method is static; the public constructor creates an instance with no state.
    /// </summary>
    public class WindowClassLibTraceHelper
    {
        public WindowClassLibTraceHelper()
        {
        }

        #region WindowGroup Traces

        /// <summary>
        /// Pair this with EndDebugTrace on the same object, since Indent and UnIndent nest
        /// TraceTool's output. Each call tests the Trace flag on its own, so the pair stays
        /// balanced only while the flag and configuration are unchanged between the two calls.
        /// </summary>
        public static void AddDebugTrace(AWindowGroup w, String Name)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfig.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    // Caller and stack details are separate options; either, both or neither are
                    // sent after the indent.
                    if (w.ParadigmPlusAppConfig.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParadigmPlusAppConfig.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Writes data under Message at the current indent level, without opening or closing a
        /// block.
        /// </summary>
        public static void SendDebugObject(AWindowGroup w, String Message, Object data)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfig.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Closes the block opened by the matching AddDebugTrace, so it relies on that call having
        /// run under the same settings.
        /// </summary>
        public static void EndDebugTrace(AWindowGroup w)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfig.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }
        #endregion
        #region Windowset Traces

        /// <summary>
        /// A windowset reads the setting from ParentWindowGroup's configuration, so a windowset
        /// without a parent group is never traced.
        /// </summary>
        public static void AddDebugTrace(AWindowset w, String Name)
        {
            if (w != null && w.ParentWindowGroup != null && w.ParentWindowGroup.ParadigmPlusAppConfig != null)
                if (w.ParentWindowGroup.ParadigmPlusAppConfig.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    if (w.ParentWindowGroup.ParadigmPlusAppConfig.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParentWindowGroup.ParadigmPlusAppConfig.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Uses the same gate as AddDebugTrace for windowsets.
        /// </summary>
        public static void SendDebugObject(AWindowset w, String Message, Object data)
        {
            if (w != null && w.ParentWindowGroup != null && w.ParentWindowGroup.ParadigmPlusAppConfig != null)
                if (w.ParentWindowGroup.ParadigmPlusAppConfig.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Unindents only when the windowset's group still has tracing on, mirroring the opening
        /// call.
        /// </summary>
        public static void EndDebugTrace(AWindowset w)
        {
            if (w != null && w.ParentWindowGroup != null && w.ParentWindowGroup.ParadigmPlusAppConfig != null)
                if (w.ParentWindowGroup.ParadigmPlusAppConfig.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }

        #endregion
        #region Window Traces

        /// <summary>
        /// A window reaches its configuration two levels up, through ParentWindowset and its
        /// ParentWindowGroup. Each link is null-checked in order before the flag is read, so a
        /// window not attached to a windowset produces no trace.
        /// </summary>
        public static void AddDebugTrace(AWindow w, String Name)
        {
            if (w != null && w.ParentWindowset != null && w.ParentWindowset.ParentWindowGroup != null && w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig != null)
                if (w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    if (w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Uses the same two-level gate as AddDebugTrace for windows.
        /// </summary>
        public static void SendDebugObject(AWindow w, String Message, Object data)
        {
            if (w != null && w.ParentWindowset != null && w.ParentWindowset.ParentWindowGroup != null && w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig != null)
                if (w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Closes the window's block under the same two-level gate.
        /// </summary>
        public static void EndDebugTrace(AWindow w)
        {
            if (w != null && w.ParentWindowset != null && w.ParentWindowset.ParentWindowGroup != null && w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig != null)
                if (w.ParentWindowset.ParentWindowGroup.ParadigmPlusAppConfig.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }

        #endregion
        #region GrilleEngine Traces

        /// <summary>
        /// For engines, the null test is on ParadigmPlusAppConfig, while Trace, TraceShowCaller and
        /// TraceShowStack are read from ParadigmPlusAppConfigTyped.
        /// </summary>
        public static void AddDebugTrace(AGrilleEngine w, String Name)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Same gate as the engine's AddDebugTrace; the object is sent only while Trace is on.
        /// </summary>
        public static void SendDebugObject(AGrilleEngine w, String Message, Object data)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Closes the engine's block when its typed configuration still has Trace on.
        /// </summary>
        public static void EndDebugTrace(AGrilleEngine w)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }

        #endregion
        #region GrilleApp Traces

        /// <summary>
        /// Grille apps are gated the same way as engines: a null test on ParadigmPlusAppConfig,
        /// with flags read from ParadigmPlusAppConfigTyped.
        /// </summary>
        public static void AddDebugTrace(AGrilleApp w, String Name)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Sends the object only while the app's Trace flag is set.
        /// </summary>
        public static void SendDebugObject(AGrilleApp w, String Message, Object data)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Ends the block opened for the app.
        /// </summary>
        public static void EndDebugTrace(AGrilleApp w)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }

        #endregion
        #region GrillePattern Traces

        /// <summary>
        /// Grille patterns follow the engine and app gate, checking their own configuration rather
        /// than a parent's.
        /// </summary>
        public static void AddDebugTrace(AGrillePattern w, String Name)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Sends the object only while the pattern's Trace flag is set.
        /// </summary>
        public static void SendDebugObject(AGrillePattern w, String Message, Object data)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Ends the block opened for the pattern.
        /// </summary>
        public static void EndDebugTrace(AGrillePattern w)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }

        #endregion

        #region AParametric Traces

        /// <summary>
        /// Parametric objects use the same direct configuration gate as engines, apps and patterns.
        /// </summary>
        public static void AddDebugTrace(AParametric w, String Name)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.Indent(Name);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowCaller)
                        TraceTool.TTrace.Debug.SendCaller("Caller", 2);
                    if (w.ParadigmPlusAppConfigTyped.TraceShowStack)
                        TraceTool.TTrace.Debug.SendStack("Stack", 2);
                }
        }

        /// <summary>
        /// Sends the object only while the parametric object's Trace flag is set.
        /// </summary>
        public static void SendDebugObject(AParametric w, String Message, Object data)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TraceTool.TTrace.Debug.SendObject(Message, data);
                }
        }

        /// <summary>
        /// Ends the block opened for the parametric object, keeping TraceTool's indentation
        /// balanced.
        /// </summary>
        public static void EndDebugTrace(AParametric w)
        {
            if (w != null && w.ParadigmPlusAppConfig != null)
                if (w.ParadigmPlusAppConfigTyped.Trace)
                {
                    TTrace.Debug.UnIndent("End");
                }
        }
        #endregion
    }
}
