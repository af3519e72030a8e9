/*
 * Owns one engine object for the life of an instance. The constructor gets the engine through
 * GetEngineObject while the current directory points at the DLL folder read from FreConfig.
 * Dispose drops the engine and then deinitializes it. Callers use the Engine property between
 * those two points, and it returns null after Dispose.
 */
using System;
using System.Runtime.InteropServices;
using FREngine;

namespace EngineLoader
{
  public class EngineLoader : IDisposable
  {
    // Returns an Engine object (FREngine.dll export, forwarded to the managed stand-in FREngineDll)
    static int		GetEngineObject(string devSN, string reserved1, string reserved2, ref IEngine engine)
    { return FREngineDll.GetEngineObject(devSN, reserved1, reserved2, ref engine); }

    // Deinitializes the engine (FREngine.dll export, forwarded to FREngineDll)
    static int		DeinitializeEngine() { return FREngineDll.DeinitializeEngine(); }

    /// <summary>
    /// Null until the constructor succeeds and null again after Dispose; Dispose checks for null so
    /// it deinitializes only once.
    /// </summary>
    IEngine					engine = null;

    public EngineLoader()
    {
      string devSN = FreConfig.GetDeveloperSN();
      string oldCurrentDirectory = Environment.CurrentDirectory;
      // The working directory is changed only for the GetEngineObject call, and the finally block
      // restores it even when creation throws.
      Environment.CurrentDirectory = FreConfig.GetDllFolder();      
      try
      {
        // Wraps COM's CoCreateInstance()
        int result = GetEngineObject(devSN, null, null, ref engine);
        // A nonzero HRESULT becomes a managed exception, which the catch below handles.
        if (result != 0)
          Marshal.ThrowExceptionForHR(result);
      }
      catch (Exception)
      {  
        // On failure the reference is dropped and finalizers run before the exception is rethrown,
        // so any partly created wrapper is released first.
        engine = null;
        GC.Collect();
        GC.WaitForPendingFinalizers();        
        throw;
      }
      finally
      {
        Environment.CurrentDirectory = oldCurrentDirectory;
      }
    }

    public void Dispose()
    {
      if (engine == null)
        return;
      // The reference is cleared and two collect-and-finalize passes run before
      // DeinitializeEngine, so the runtime wrappers held on the engine are released ahead of
      // deinitialization.
      engine = null;
      GC.Collect();
      GC.WaitForPendingFinalizers();
      GC.Collect();
      GC.WaitForPendingFinalizers();

      int result = DeinitializeEngine();
      if (result != 0)
        Marshal.ThrowExceptionForHR(result);      
    }

    public IEngine Engine
    {
      get { return engine; }
    }
  }
}
