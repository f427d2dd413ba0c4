/*
 * Declares an abstract, remotable parametric object that subclasses fill in with configuration,
 * naming, library, user, client, position and glass data, plus drawing and parameter hooks.
 * Deriving from MarshalByRefObject lets instances be used by reference across .NET remoting
 * boundaries.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;

namespace WeltaRia;
public abstract class AParametric : MarshalByRefObject, ICloneable
{
    #region Abstract Methods and Properties

    public abstract object Clone();

    /// <summary>
    /// Second Clone form takes a library object and returns the typed base instead of object.
    /// </summary>
    public abstract AParametric Clone(MIREVELLibrary library);

    public abstract object ParadigmPlusAppConfig
    {
        get;
        set;
    }

    /// <summary>
    /// Read-only typed view alongside the object-typed ParadigmPlusAppConfig property above.
    /// </summary>
    public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
    {
        get;
    }

    public abstract string Class
    {
        get;
        set;
    }

    public abstract string Moniker
    {
        get;
        set;
    }

    public abstract ParadigmPerformanceList paradigmPerformanceList
    {
        get;
        set;
    }

    public abstract bool RemoteMode
    {
        get;
        set;
    }

    public abstract bool DebugMode
    {
        get;
        set;
    }

    public abstract MIREVELLibrary LibraryObject
    {
        get;
        set;
    }

    public abstract ConfigNameValue ConfigNameValues
    {
        get;
        set;
    }

    public abstract clsUser UserObject
    {
        get;
        set;
    }

    public abstract ClientInfo clientInfo
    {
        get;
        set;
    }

    public abstract int X
    {
        get;
        set;
    }

    public abstract int Y
    {
        get;
        set;
    }

    public abstract GlassList glass
    {
        get;
        set;
    }

    public abstract AStainedGlass StainedGlassObj
    {
        get;
        set;
    }

    public abstract ArrayList DrawMe();

    /// <summary>
    /// The layer list is passed by ref, so an implementation may replace the caller's list as well
    /// as return one.
    /// </summary>
    public abstract ArrayList DrawMeLayers(ref ArrayList oALLayers);

    public abstract void AddParameter(string sA, string sB);

    public abstract void AddParameter(string s, float f);

    #endregion

    #region Helper Methods

    /// <summary>
    /// Keeps the remoted object alive indefinitely
    /// </summary>
    /// <returns></returns>
    public override object InitializeLifetimeService()
    {
        // Under .NET remoting a null lease means the object never expires, so it lives as long as
        // its process or until disconnected.
        return null;
    }

    /// <summary>
    /// Cleanup for remoting
    /// </summary>
    public void Dispose()
    {
    }

    #endregion
}
