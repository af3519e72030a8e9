/*
 * A dictionary from option names to value lists; the second constructor lets callers choose how
 * keys compare, for example ignoring case.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class Options : Dictionary<string, List<string>>
    {
        public Options()
        {

        }
        public Options(StringComparer sc) : base(sc)
        {

        }
    }
}
