/*
 * Two-valued mode with explicit numeric values System = 0 and Mannual = 1.
 */
namespace SolviFen.Presentation.Helpers
{
    public enum EventMode
    {
        System = 0,
        Mannual = 1

    }

}
