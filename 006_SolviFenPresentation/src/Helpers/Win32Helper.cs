using System;
using System.Runtime.InteropServices;

namespace SolviFen.Presentation.Helpers
{
    /// <summary>
    /// Win32Helper
    /// </summary>
    public static class Win32Helper
    {
        #region <= [UNMANAGED CODE] =>
        #region <= Text Box CONSTANTS =>
        /// <summary>
        /// EM_SETPASSWORDCHAR
        /// </summary>
        public const int EM_SETPASSWORDCHAR = 0xCC;

        /// <summary>
        /// EM_EMPTYUNDOBUFFER
        /// </summary>
        public const int EM_EMPTYUNDOBUFFER = 0xCD;

        /// <summary>
        /// WM_CUT
        /// </summary>
        public const int WM_CUT = 0x0300;

        /// <summary>
        /// WM_COPY
        /// </summary>
        public const int WM_COPY = 0x0301;

        /// <summary>
        /// WM_PASTE
        /// </summary>
        public const int WM_PASTE = 0x0302;

        /// <summary>
        /// WM_CLEAR
        /// </summary>
        public const int WM_CLEAR = 0x0303;

        /// <summary>
        /// WM_UNDO
        /// </summary>
        public const int WM_UNDO = 0x0304;

        /// <summary>
        /// EM_CANUNDO
        /// </summary>
        public const int EM_CANUNDO = 0xC6;

        /// <summary>
        /// EM_UNDO
        /// </summary>
        public const int EM_UNDO = 0xC7;
        #endregion
        #region <= Text Box METHODS =>
        /// <summary>
        /// Sends the message.
        /// </summary>
        /// <param name="hWnd">The h WND.</param>
        /// <param name="msd">The MSD.</param>
        /// <param name="Param">The param.</param>
        /// <param name="Param2">The param2.</param>
        /// <returns></returns>
        [DllImport("user32.dll")]
        public static extern int SendMessage(IntPtr hWnd, int msd, int Param, int Param2);
        #endregion
        #region <= Execute Application METHODS =>
        /// <summary>
        /// Waits for single object.
        /// </summary>
        /// <param name="hHandle">The h handle.</param>
        /// <param name="dwMilliseconds">The dw milliseconds.</param>
        /// <returns></returns>
        [DllImport("kernel32")]
        public static extern uint WaitForSingleObject(IntPtr hHandle, uint dwMilliseconds);

        /// <summary>
        /// Gets the exit code process.
        /// </summary>
        /// <param name="hProcess">The h process.</param>
        /// <param name="lpExitCode">The lp exit code.</param>
        /// <returns></returns>
        [DllImport("kernel32", SetLastError = true)]
        public static extern int GetExitCodeProcess(IntPtr hProcess, ref int lpExitCode);
        #endregion
        #endregion
    }
}
