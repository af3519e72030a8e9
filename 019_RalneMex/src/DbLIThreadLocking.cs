/*
 * Provides a single process-wide object that callers can lock on.
 */
namespace RalneMex
{
    public static class DbLIThreadLocking
    {
        public static object Lock = new object();
    }
}
