using System;

namespace DbArchiveLib
{
    /// <summary>
    /// This class is called Common because it operates on data that is not specific to a single input entity
    /// Instead, there are setup calls that are made for updating data, but containers aren't created 
    /// Therefore the requests don't form part of this namespace
    /// </summary>
    public partial class Common
    {
        /// <summary>
        /// returns true if the BLOB type (int) is a container BLOB type implemented in this namespace
        /// </summary>
        /// <param name="type">type of BLOB, as returned from DbArchive backend, in a call such as DbCSGetBLOBList</param>
        /// <returns>true if the supplied type is a BLOB container type reconigsed by this library </returns>
        public static bool BLOBIsContainer(int type)
        {
            bool bconvert = false;
            bool bdlprocess = false;
            bool mimerequest = false;
            int nviewer = 0;

            if (!EvaluateBLOBViewing(type, ref bconvert, ref bdlprocess, ref mimerequest, ref nviewer))
            {
                return false;
                
            }

            // Only the four container types set bdlprocess. So this is true just for them, and
            // false for unrecognised types.
            return bdlprocess;
        }
        /// <summary>
        /// returns the BLOB "viewer", based upon a supplied BLOB type
        /// </summary>
        /// <param name="type">type of BLOB, as returned from DbArchive backend, in a call such as DbCSGetBLOBList</param>
        /// <returns>viewer id; 0 if the type is not recognised</returns>
        public static int BLOBViewer(int type)
        {
            bool bconvert = false;
            bool bdlprocess = false;
            bool mimerequest = false;
            int nviewer = 0;

            // The result is ignored. An unrecognised type leaves nviewer at 0, the same value the
            // converted image types get.
            EvaluateBLOBViewing(type, ref bconvert, ref bdlprocess, ref mimerequest, ref nviewer);
            return nviewer;
        }

        /// <summary>
        /// returns true if the BLOB type is recognised by this library
        /// </summary>
        /// <param name="type">BLOB type</param>
        /// <returns>true if the type is supported</returns>
        public static bool BLOBValid(int type)
        {
            bool bconvert = false;
            bool bdlprocess = false;
            bool mimerequest = false;
            int nviewer = 0;
            return EvaluateBLOBViewing(type, ref bconvert, ref bdlprocess, ref mimerequest, ref nviewer);
        }

        /// <summary>
        /// does the bulk of the work converting a file type with attributes into a recognisible set of attributes
        /// </summary>
        /// <param name="type">type of the blob or the file</param>
        /// <param name="bconvert">flag indicating conversion is required</param>
        /// <param name="bdlprocess">flag indicating that the document list is required</param>
        /// <param name="mimerequest">flag indicating that the MIME is to be requested</param>
        /// <param name="nviewer">viewer to be used</param>
        /// <returns>true if the type is supported</returns>
        public static bool EvaluateBLOBViewing(int type, ref bool bconvert, ref bool bdlprocess, ref bool mimerequest, ref int nviewer)
        {
            // The outputs are reset first, so an unsupported type returns false with all flags
            // false and nviewer 0.
            bconvert = false;
            bdlprocess = false;
            mimerequest = false;
            nviewer = 0;

            // The container types are tested before the ">= 1000" branch. A container value that
            // is also 1000 or above therefore still takes the container path.
            if (type == (int)(255u | DbArchiveIF.BT_CONTAINER) ||
                type == (int)(256u | DbArchiveIF.BT_CONTAINER) ||
                type == (int)(4u | DbArchiveIF.BT_CONTAINER))
            {
                mimerequest = false;
                bconvert = true;
                bdlprocess = true;
            }
            else if (type == (int)(257u | DbArchiveIF.BT_CONTAINER))
            {
                mimerequest = false;
                bconvert = true;
                bdlprocess = true;
            }
            else if (type == 2)
            {
                mimerequest = false;
                bconvert = true;
                bdlprocess = false;
            }
            else if (type == 11)
            {
                mimerequest = false;
                bconvert = true;
                bdlprocess = false;
            }
            else if(type == 1)
            {
                mimerequest = false;
                bconvert = true;
                bdlprocess = false;
            }
            else if (type == 12)
            {
                mimerequest = false;
                bconvert = true;
                bdlprocess = false;
                // Viewer values: 0 for types 1, 2, 11 and the containers; 1 for types 12, 8, 9, 10
                // and 1000 and above; 2 for type 3.
                nviewer = 1;
            }
            else if (type == 8 || type == 9 || type == 10)
            {
                mimerequest = false;
                bconvert = false;
                bdlprocess = false;
                nviewer = 1;
            }
            else if (type == 3)
            {
                mimerequest = false;
                bconvert = false;
                bdlprocess = false;
                nviewer = 2;
            }
            else if (type >= 1000)
            {
                // Types 1000 and above are the only ones that need a MIME request, and they are
                // never converted.
                mimerequest = true;
                bconvert = false;
                bdlprocess = false;
                nviewer = 1;
            }
            else 
            {
                return false; // unsupported BLOB type
            }

            return true;
        }
        /// <summary>
        /// splits "key:value" tags, used in old DbArchive for depositing tagfiles
        /// </summary>
        /// <param name="strin"></param>
        /// <param name="strfirst"></param>
        /// <param name="strsecond"></param>
        /// <param name="delim"></param>
        /// <returns></returns>
        public static bool Split(string strin, ref string strfirst, ref string strsecond, char delim)
        {
            // Splits at the first delim, so "a:b:c" gives "a" and "b:c", and ":x" gives "" and
            // "x". When it returns false, both outputs are left unchanged.
            if (string.IsNullOrEmpty(strin)) return false;

            int indx = strin.IndexOf(delim);
            if (indx < 0) return false;

            strfirst = strin.Substring(0, indx);
            strsecond = strin.Substring(indx + 1, strin.Length - (indx + 1));
            return true;
        }
    }
}
