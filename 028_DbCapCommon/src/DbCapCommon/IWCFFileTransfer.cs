using System.IO;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace DbCapCommon
{
    /// <summary>
    /// Page image upload and download (endpoint configuration "RalneMex.WCFFileTransfer" when the
    /// server runs a separate file channel on port + 1). Failures come back as
    /// FaultException&lt;DbCapWCFException&gt;.
    /// </summary>
    [ServiceContract]
    public interface IWCFFileTransfer
    {
        [OperationContract]
        [FaultContract(typeof(DbCapWCFException))]
        RemoteFileInfo wcfGetFile(DocumentImageRequest req);

        [OperationContract]
        [FaultContract(typeof(DbCapWCFException))]
        void wcfPutFile(RemoteFileInfo req);
    }

    /// <summary>
    /// A file in transit: the names travel as headers, the content as the message body.
    /// UserData carries the document id on upload.
    /// </summary>
    [MessageContract]
    public class RemoteFileInfo
    {
        [MessageHeader(MustUnderstand = true)]
        public string FileName { get; set; }

        [MessageHeader(MustUnderstand = true)]
        public long Length { get; set; }

        [MessageHeader(MustUnderstand = true)]
        public string UserData { get; set; }

        [MessageBodyMember(Order = 1)]
        public Stream FileByteStream { get; set; }
    }

    /// <summary>
    /// Asks for one file of a queued document: DocIdx is the document's queue folder name.
    /// </summary>
    [MessageContract]
    public class DocumentImageRequest
    {
        [MessageBodyMember(Order = 1)]
        public string DocIdx { get; set; }

        [MessageBodyMember(Order = 2)]
        public int PageIdx { get; set; }

        [MessageBodyMember(Order = 3)]
        public string FileName { get; set; }
    }

    /// <summary>
    /// Detail of a server fault.
    /// </summary>
    [DataContract]
    public class DbCapWCFException
    {
        [DataMember]
        public string Message { get; set; }

        public DbCapWCFException(string message)
        {
            Message = message;
        }
    }

    /// <summary>
    /// Template handle on the WCF channel: the template's extraction type as the server gave it.
    /// </summary>
    public class wcfTemplateProxy
    {
        int m_extracttype = 0;

        public wcfTemplateProxy(int extracttype)
        {
            m_extracttype = extracttype;
        }

        public int ExtractType()
        {
            return m_extracttype;
        }
    }
}
