/*
 * Defines permission values as distinct powers of two, so several can be combined into one
 * integer, as MODIFY | DELETE gives 3.
 */
namespace DbCapCommon
{
    public static class DbCapConsts
    {
        /// <summary>
        /// Each bit stands alone, so testing (mask &amp; (int)Perm.ACCEPT) != 0 checks one
        /// permission.
        /// </summary>
        public enum Perm
        {
            MODIFY = 1,
            DELETE = 2,
            EDITDOCDAT = 4,
            EDITTPL = 8,
            EDITTPLZONES = 16,
            EDITTPLUSERDATA = 32,
            EDITTPLUSERDATAFORCE = 64,
            EDITTPLPROPS = 128,
            DISPLAYZONES = 256,
            ACCEPT = 512,
            ONHOLD = 1024,
            REINSTATE = 2048,
            REPROCESS = 4096,
            ADMINMANAGE = 8192,
            ADMINACCESS = 16384
        }
    }
}
