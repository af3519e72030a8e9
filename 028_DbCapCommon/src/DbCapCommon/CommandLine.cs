/*
 * Reads switches from a command-line array and consumes each match by blanking its entries in the
 * caller's array, so later lookups skip them and leftover entries can be found afterwards. Help is
 * detected from four fixed tokens, and a switch value is taken either glued to the switch name or
 * from the next argument.
 */
using System;

namespace DbCapCommon
{
    public class CommandLine
    {
        public static bool HelpNeeded(string[] args)
        {
            bool helpneeded = false;
            for (int i = 0; i < args.Length; i++)
            {
                if (string.IsNullOrEmpty(args[i]))
                    continue;

                string data = args[i].ToUpper();
                // The comparison uses the upper-cased argument, so -help and Help also match; only
                // the first match is blanked.
                if (data == "-HELP" || data == "HELP" || data == "-?" || data == "?")
                {
                    helpneeded = true;
                    args[i] = "";

                    break;
                }
            }

            return helpneeded;
        }

        public static string GetSwitch(string name, string[] args, bool bcasesensitive)
        {
            string v = null;
            string swtch = null;
            string datav = null;
            string processedname = null;

            int score = 0;
            int score2 = 0;

            if (string.IsNullOrEmpty(name)) return null;
            if (!bcasesensitive) processedname = name.ToUpper(); else processedname = name;
			
			for (int i = 0; i < args.Length; i++)
			{				
				if (string.IsNullOrEmpty(args[i]))
                    continue;

				// Prefix case: with name "-u" and argument "-ubob", the first 2 characters match
				// and "bob" is returned. Exact case: argument "-u" takes the next argument as its
				// value, but if "-u" is the last argument nothing is returned and it is not
				// blanked.
				score = name.Length;
				score2 = args[i].Length;

                // TEXT_VALUE
				if (score < score2)
				{
					swtch = args[i].Substring(0, score);
					datav = args[i].Substring(score);					
					if (!bcasesensitive) swtch = swtch.ToUpper();	
									
					if (processedname == swtch)
					{							
						v = datav;                        
                        args[i] = "";

						break;
					}
				}

				// TEXT VALUE
				if (score == score2)
				{                    
					swtch = args[i];
					if (!bcasesensitive) swtch = swtch.ToUpper();

					if (processedname == swtch)
					{
						if (i < args.Length -1)
						{
							v = args[i + 1];
                            args[i] = "";
                            args[i + 1] = "";

							break;
						}
					}
				}
			}

            return v;
        }
    }
}
