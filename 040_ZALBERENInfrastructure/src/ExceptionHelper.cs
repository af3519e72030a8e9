using System;
using System.Diagnostics;

namespace ZALBEREN.Infrastructure.Common.Exceptions
{
    /// <summary>
    /// Handles an exception caught in a layer of the program according to the policy named after
    /// that layer ("DataAccess", "BusinessLogic", "Presentation").
    /// </summary>
    public static class ExceptionHelper
    {
        /// <summary>
        /// Writes the exception to the trace listeners and returns true: every policy leaves the
        /// caller to rethrow or report it.
        /// </summary>
        public static bool ProcessException(Exception ex, string policy)
        {
            Trace.TraceError("[{0}] {1}", policy, ex);
            return true;
        }
    }
}
