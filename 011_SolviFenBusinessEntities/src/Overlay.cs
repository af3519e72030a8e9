/*
 * Describes one overlay image: the id and file name it has on the server, plus a local file name,
 * a local handle and an image format code.
 */
namespace SolviFen.BusinessEntities
{
    using SolviFen.BusinessEntities.Enum;


    public class Overlay
    {
        int _id;
        string _serverFileName;
        string _localFileName;
        int _localHandle;
        int _imageFileType;

        public Overlay()
        {
        }

        /// <summary>
        /// Sets only the id and server name; the local fields stay null or 0 until filled.
        /// </summary>
        public Overlay(int id, string name)
            : this()
        {
            _id = id;
            _serverFileName = name;
        }

        public int Id
        {
            get { return _id; }
            set { _id = value; }
        }

        public string ServerFileName
        {
            get { return _serverFileName; }
            set { _serverFileName = value; }
        }

        public string LocalFileName
        {
            get { return _localFileName; }
            set { _localFileName = value; }
        }

        public int LocalHandle
        {
            get { return _localHandle; }
            set { _localHandle = value; }
        }

        /// <summary>
        /// An int rather than the enum: (int)ImageFileType.GFX_TIF stores 2. A new Overlay holds 0,
        /// which is GFX_UNKNOWN.
        /// </summary>
        public int ImageFileType
        {
            get { return _imageFileType; }
            set { _imageFileType = value; }
        }

    }
}
