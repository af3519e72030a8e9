/*
 * Moves fax overlay files between the server named by SolviFenConstants.hServer and the local
 * DbClient temp directory, using the DbCSFaxLib and DbCSImageLib calls. GetAll walks the server's
 * overlay list through an open, find-next, close sequence. It downloads each entry into a temp
 * file whose name is built from a prefix and a running number, and records the file's image type.
 * Update sends one overlay's local file back. The other methods only build temp file names, apart
 * from CanConvertToBMP, which also runs a conversion.
 */
using System;
using System.Collections.Generic;
using System.Text;
using SolviFen.BusinessEntities;

namespace SolviFen.DataAccess
{
    /// <summary>
    /// Lists the overlays on the server SolviFenConstants.hServer and downloads each one into a temp
    /// file. It also uploads local overlay files back to the server.
    /// </summary>
    public class OverlayDAC
    {
        /// <summary>
        /// Returns null, not an empty array, when the find handle cannot be opened. Otherwise it
        /// returns one Overlay per server entry, with Ids 1, 2, 3 and so on in the order found.
        /// </summary>
        public Overlay[] GetAll()
        {
            int handle = DbCSFaxLib.DbCSFaxOpenFindOverlay(SolviFenConstants.hServer);
            if (handle == 0)
                return null;

            List<Overlay> overlays = new List<Overlay>();

            StringBuilder sReturnData = new StringBuilder(256);
            StringBuilder localFileName = new StringBuilder(256);

            int flag = 0;

            int count = 0;
            Overlay overlay = null;
            string clientTempDirectory = SystemSettingHelper.AllocateTemporaryDirectory();
            do
            {
                // A nonzero result means sReturnData now holds the next server file name. Zero
                // ends the loop. The buffer is reused on each pass, and ToString below copies its
                // current text.
                flag = DbCSFaxLib.DbCSFaxFindNextOverlay(handle, sReturnData, sReturnData.Capacity);
                if (flag != 0)
                {
                    count++;
                    // The running count is the unique number, so each overlay gets a different
                    // local name with the "OPX" prefix.
                    SystemSettingHelper.GetTempFileName(clientTempDirectory, "OPX", count, localFileName);
                    overlay = new Overlay();
                    overlay.Id = count;
                    overlay.ServerFileName = sReturnData.ToString();
                    overlay.LocalFileName = localFileName.ToString();
                    overlay.LocalHandle = DbCSFaxLib.DbCSFaxGetOverlayFile(SolviFenConstants.hServer, overlay.ServerFileName, overlay.LocalFileName);
                    // The type is read from the local file, so it depends on the download on the
                    // line above having written that file.
                    overlay.ImageFileType = DbCSImageLib.get_file_type(overlay.LocalFileName);
                    overlays.Add(overlay);
                }
            } while (flag != 0);

            // The find handle is closed only after the loop, once FindNext has returned zero.
            DbCSFaxLib.DbCSFaxCloseFindOverlay(handle);

            return overlays.ToArray();
        }

        /// <summary>
        /// Returns the library's result for the upload, or -1 when the overlay is null.
        /// </summary>
        public int Update(Overlay entity)
        {
            Overlay overlay = (Overlay)entity;
            if (null != overlay)
            {
                return DbCSFaxLib.DbCSFaxPutOverlayFile(SolviFenConstants.hServer, overlay.ServerFileName, overlay.LocalFileName);
            }
            return -1;
        }

        /// <summary>
        /// Builds one temp path for each i from minFileNo to maxFileNo inclusive, with the prefix
        /// "OBM" plus i and faxId as the unique number. For example, 1 to 3 gives prefixes OBM1,
        /// OBM2 and OBM3. If minFileNo is greater than maxFileNo the list is empty. No image is
        /// written here.
        /// </summary>
        public System.Collections.ArrayList GetOverlayImagesPath(int minFileNo, int maxFileNo, int faxId)
        {
            System.Collections.ArrayList sEntity = new System.Collections.ArrayList();
            for (int i = minFileNo; i <= maxFileNo; i++)
            {
                StringBuilder localFileName = new StringBuilder(256);
                string clientTempDirectory = SystemSettingHelper.AllocateTemporaryDirectory();
                if (!string.IsNullOrEmpty(clientTempDirectory))
                {
                    SystemSettingHelper.GetTempFileName(clientTempDirectory, "OBM"+i.ToString() , faxId, localFileName);
                    sEntity.Add(localFileName.ToString());
                }
            }
            return sEntity;

        }

        /// <summary>
        /// Runs the BMP conversion only for overlays whose ImageFileType is 1. It returns false
        /// when the temp directory string is empty or the type differs.
        /// </summary>
        public bool CanConvertToBMP(Overlay overlay)
        {
            StringBuilder localFileName = new StringBuilder(256);
            string clientTempDirectory = SystemSettingHelper.AllocateTemporaryDirectory();
            if (!string.IsNullOrEmpty(clientTempDirectory))
            {
                if (overlay.ImageFileType == 1)
                {
                    // The target name uses the prefix "OBM" with Id + 1, so the overlay with Id 3
                    // gets unique number 4.
                    SystemSettingHelper.GetTempFileName(clientTempDirectory, "OBM", overlay.Id + 1, localFileName);
                    // Any nonzero result from convert_to_BMP becomes true.
                    return Convert.ToBoolean(DbCSImageLib.convert_to_BMP(overlay.LocalFileName, localFileName.ToString(), null));
                }
            }
            return false;
        }
    }
}
