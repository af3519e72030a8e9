using SolviFen.DataAccess;
using SolviFen.BusinessEntities;
using System.Collections;

namespace SolviFen.BusinessLogic
{
    /// <summary>
    /// Pass-through facade over OverlayDAC. It holds no state beyond its own data-access instance.
    /// </summary>
    public class OverlayBC
    {
        OverlayDAC _dac = new OverlayDAC();

        /// <summary>
        /// Get all Overlay entities
        /// </summary>
        /// <returns>Overlay entities</returns>
        public Overlay[] GetAll()
        {
            return _dac.GetAll();
        }

        /// <summary>
        /// Update Overlay entity
        /// </summary>
        /// <param name="entity">Overlay entity</param>
        /// <returns>Whether update success</returns>
        public int Update(Overlay entity)
        {
            return _dac.Update(entity);
        }

        /// <summary>
        /// Get the overlay image file paths.
        /// </summary>
        /// <param name="minFileNo">minFileNo</param>
        /// <param name="maxFileNo">maxFileNo</param>
        /// <param name="faxId">fax Id</param>
        /// <returns>The overlay image file paths</returns>
        public ArrayList GetOverlayImages(int minFileNo, int maxFileNo, int faxId)
        {
            // minFileNo and maxFileNo are meant to be the range reported by
            // FaxBC.DbCSFaxGetImageList for the same faxId.
            return _dac.GetOverlayImagesPath(minFileNo, maxFileNo, faxId);
        }

        /// <summary>
        /// Determine whether the overlay file can convert to bmp file.
        /// </summary>
        /// <param name="overlay">The overlay item.</param>
        /// <returns>whether the overlay file can convert to bmp file or not.</returns>
        public bool CanConvertToBMP(Overlay overlay)
        {
            return _dac.CanConvertToBMP(overlay);
        }
    }
}
