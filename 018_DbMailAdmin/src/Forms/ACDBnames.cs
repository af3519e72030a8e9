/*
 * Two shared static string-to-int maps; both stay null until assigned.
 */
using System.Collections.Generic;

namespace DbMailAdmin.Forms
{
	class ACDBnames {

        static internal Dictionary<string, int> MessageState;
        static internal Dictionary<string, int> SendStatus;
    }
}
