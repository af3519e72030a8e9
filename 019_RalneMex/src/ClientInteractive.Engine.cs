using System;

namespace RalneMex
{
    public partial class ClientInteractive
    {
        /// <summary>
        /// Creates the engine as the out-of-process component, through its ProgId. There is no
        /// COM: the engine class carrying that ProgId in the loaded assemblies is made.
        /// </summary>
        public bool CreateEngineActiveXExe(ref string strerrmsg)
        {
            try
            {
                foreach (System.Reflection.Assembly a in new System.Reflection.Assembly[] { typeof(DbCaptureVB.Engine).Assembly })
                    foreach (Type t in a.GetTypes())
                    {
                        object[] progid = t.GetCustomAttributes(typeof(System.Runtime.InteropServices.ProgIdAttribute), false);
                        if (progid.Length > 0 && ((System.Runtime.InteropServices.ProgIdAttribute)progid[0]).Value == "DbCaptureVB.Engine")
                        {
                            m_comengine = Activator.CreateInstance(t);
                            return true;
                        }
                    }
                strerrmsg = "Unable to create DbCaptureVB.Engine, check DbCapture installation";
            }
            catch (Exception ex)
            {
                strerrmsg = "Unable to create DbCaptureVB.Engine, check DbCapture installation\r\n" + ex.Message;
            }
            Console.WriteLine(strerrmsg);
            m_comengine = null;
            return false;
        }
    }
}
