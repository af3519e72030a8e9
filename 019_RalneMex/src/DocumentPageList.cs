/*
 * Fills the inherited Pages list from the COM engine held by a ClientInteractive, adding one Page
 * per engine page (numbered from 1) with front and back name, position and rotation. If COM is
 * unavailable at construction, m_dbcapture stays null and nothing is loaded.
 */
using V1DocumentList;

namespace RalneMex
{
	public class DocumentPageList : V1DocumentList.DListBase
	{
		ClientInteractive m_dbcapture = null;

		public DocumentPageList(ClientInteractive dbcapture)
		{
			string strerrmsg = "";
			if (!dbcapture.COMAvailable(ref strerrmsg))
				return;

			m_dbcapture = dbcapture;

            RefreshPagesFromCOM_DLLMethod(ref strerrmsg);
        }

        private void RefreshPagesFromCOM_DLLMethod(ref string strerrmsg)
		{
			if (!m_dbcapture.COMAvailable(ref strerrmsg))
				return;

			Pages.Clear();
			int npages = EngineIf.COMGetNumPages(m_dbcapture.COMEngine);
			for (int n = 1; n <= npages; n++)
			{
				string str1 = "";
				int n1 = 0;
				int n2 = 0;//rotation

				string str2 = "";
				int n3 = 0;
				int n4 = 0;//rotation

				// Pages for which this call returns false are skipped, so Pages can hold fewer
				// entries than COMGetNumPages reported.
				if (EngineIf.COMGetPageData(m_dbcapture.COMEngine,
											n,
											ref str1,
											ref n1,
											ref n2,
											ref str2,
											ref n3,
											ref n4))
				{
					V1DocumentList.Page page = new V1DocumentList.Page();
					page.FrontName = str1;
					page.FrontPosition = n1;
					page.FrontRotation = n2;

					page.BackName = str2;
					// An empty back name is stored as null, so a missing back side always reads as
					// null.
					if (string.IsNullOrEmpty(page.BackName))
						page.BackName = null;
					page.BackPosition = n3;
					page.BackRotation = n4;

					Pages.Add(page);
				}
			}
		}
	}
}
