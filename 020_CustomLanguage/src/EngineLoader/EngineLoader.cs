/*
 * Gets an engine object through FREngineDll with the working directory temporarily set to the
 * configured DLL folder, and exposes it through the Engine property. Dispose drops the reference,
 * forces garbage collection so finalizers can run, and then deinitializes the engine. Engine stays
 * null if construction fails, and Dispose does nothing once engine is null.
 */
using System;
using System.Runtime.InteropServices;
using FREngine ;

namespace EngineLoader
{
    public class EngineLoader: IDisposable
    {
        // The FREngine.dll exports, forwarded to the managed stand-in FREngineDll.
        static int GetEngineObject(String devSN, // Developer's serial number
                                            String reserved1, // reserved1 must be empty
                                            String reserved2, // reserved2 must be empty
                                            ref IEngine engine) // Engine object
        { return FREngineDll.GetEngineObject(devSN, reserved1, reserved2, ref engine); }
        // Deinitializes engine. Call this function before each program exit.
        static int DeinitializeEngine() { return FREngineDll.DeinitializeEngine(); }

        private IEngine engine = null;

        public EngineLoader()
        {
            String devSN = FreConfig.GetDeveloperSN();

            String savedDir = System.Environment.CurrentDirectory;
            // Switched so that loading resolves against the DLL folder; the finally block restores
            // it whether loading succeeds or throws.
            System.Environment.CurrentDirectory = FreConfig.GetDllFolder();

            try
            {
                int hr;
                hr = GetEngineObject(devSN, null, null, ref engine);
                // A failing HRESULT becomes an exception, which the catch below rethrows after
                // clearing engine.
                Marshal.ThrowExceptionForHR(hr);
            }
            catch (Exception)
            {
                engine = null;
                GC.Collect();
                GC.WaitForPendingFinalizers();
                throw;
            }
            finally
            {
                System.Environment.CurrentDirectory = savedDir;
            }
        }

		public void Dispose()
        {
            if (engine == null)
                return;

            engine = null;

            // Two collect-and-wait passes let finalizers of objects still referencing the engine
            // run before DeinitializeEngine is called.
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
            GC.WaitForPendingFinalizers();

            int hr = DeinitializeEngine();
            Marshal.ThrowExceptionForHR(hr);
        }

        public IEngine Engine
        {
            get
            {
                return engine;
            }
        }

    }
}
