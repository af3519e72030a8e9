// Stand-in for the kernel32 global memory calls (GlobalLock, GlobalUnlock, GlobalFree) on the image
// handles that scanner and imaging stand-ins hand over, and for SetEnvironmentVariableA. A block holds
// a managed object (a DIB is a Bitmap), so a handle is a key to it; locking gives the handle back, as
// for fixed memory.
using System;
using System.Collections.Generic;

namespace Win32
{
    public static class GlobalMemory
    {
        class Block { public object Contents; public int Locks; }

        static readonly Dictionary<long, Block> blocks = new Dictionary<long, Block>();
        static long last = 0x10000;

        /// <summary>A new block holding contents (for the stand-ins, in place of GlobalAlloc and a copy).</summary>
        public static IntPtr Alloc(object contents)
        {
            lock (blocks)
            {
                last += 8;
                blocks.Add(last, new Block { Contents = contents });
                return new IntPtr(last);
            }
        }

        /// <summary>What the block holds; null for a handle that is not (or no longer) allocated.</summary>
        public static object Contents(IntPtr handle)
        {
            lock (blocks)
            {
                Block block;
                return blocks.TryGetValue(handle.ToInt64(), out block) ? block.Contents : null;
            }
        }

        public static IntPtr GlobalLock(IntPtr handle)
        {
            lock (blocks)
            {
                Block block;
                if (!blocks.TryGetValue(handle.ToInt64(), out block)) return IntPtr.Zero;
                block.Locks++;
                return handle;
            }
        }

        /// <summary>True while the block stays locked; false once unlocked or for an unknown handle.</summary>
        public static bool GlobalUnlock(IntPtr handle)
        {
            lock (blocks)
            {
                Block block;
                if (!blocks.TryGetValue(handle.ToInt64(), out block) || block.Locks == 0) return false;
                return --block.Locks > 0;
            }
        }

        /// <summary>Releases the block (disposing what it holds): Zero on success, the handle when unknown.</summary>
        public static IntPtr GlobalFree(IntPtr handle)
        {
            Block block;
            lock (blocks)
            {
                if (!blocks.TryGetValue(handle.ToInt64(), out block)) return handle;
                blocks.Remove(handle.ToInt64());
            }
            IDisposable disposable = block.Contents as IDisposable;
            if (disposable != null) disposable.Dispose();
            return IntPtr.Zero;
        }
    }

    public static class ProcessEnvironment
    {
        /// <summary>Sets the variable for this process: nonzero on success.</summary>
        public static int SetEnvironmentVariableA(string lpName, string lpValue)
        {
            Environment.SetEnvironmentVariable(lpName, lpValue);
            return 1;
        }
    }
}
