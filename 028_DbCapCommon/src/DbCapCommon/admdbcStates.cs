/*
 * A list of state entries for a profile that marks which entries a comma-separated allow list
 * makes visible, and looks up an entry by its numeric state.
 */
using System;
using System.Collections.Generic;

namespace DbCapCommon
{
  public  class admdbcStates : List<admdbcStateData>
    {
        /// <summary>
        /// Replaces the contents with profilestates and sets Visible on each passed-in entry. The
        /// match is exact and untrimmed: "1,3" shows states 1 and 3, but "1, 3" shows only 1
        /// because " 3" does not equal "3".
        /// </summary>
        public void AddStates (List<admdbcStateData> profilestates , string csvallowable)
        {
            Clear();

            string[] strvals = csvallowable.Split(new char[] { ',' });
            foreach (admdbcStateData state in profilestates)
            {
                state.Visible = stateallowable(state.State.ToString(), strvals);
                Add(state);
            }
        }

        private bool stateallowable (string val , string[] strstates)
        {
            foreach (string strval in  strstates)
            {
                if ( val == strval ) return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the first entry whose State equals nstate, or null when none does.
        /// </summary>
        public admdbcStateData FindDbcStateEntry(int nstate)
        {
            List<admdbcStateData> resultList;
            resultList = FindAll(delegate(admdbcStateData dbctest) { return dbctest.State == nstate; });
            if (resultList.Count == 0) return null;
            return resultList[0];
        }

        public admdbcStateData FindDbcStateEntry(string strstate)
        {
            List<admdbcStateData> resultList;
            int nstate = 0;
            // Text that is not an integer returns null rather than throwing.
            if (!int.TryParse (strstate,out nstate)) return null;
            resultList = FindAll(delegate(admdbcStateData dbctest) { return dbctest.State == nstate; });
            if (resultList.Count == 0) return null;
            return resultList[0];
        }

    }
}
