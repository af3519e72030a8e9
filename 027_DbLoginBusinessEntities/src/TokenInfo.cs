/*
 * Holds token counts, allocation limits and an expiry date for one CID. The constructor starts
 * NameLimits as an empty per-user list, so lookups through its indexer work at once.
 */
using System;

namespace DbLogin.BusinessEntities
{
    public class TokenInfo
    {
        public TokenInfo()
        {
            NameLimits = new UserAllocateList();
        }
        public int CID { get; set; }
        public string DisplayName { get; set; }
        public int TotalTokenCount { get; set; }
        public int NamedAllocLimit { get; set; }
        public int PoolAllocLimit { get; set; }
        public int AllocatedNamedTokenCount { get; set; }
        public int CurNamedTokenCount { get; set; }
        public int CurPoolTokenCount { get; set; }
        public DateTime ExpiryDate { get; set; }
        public UserAllocateList NameLimits { get; set; }

    }
}
