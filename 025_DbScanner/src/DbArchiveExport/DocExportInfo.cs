/*
 * DocExportInfo gathers what the export knows about one document in a folder: its batch and name,
 * its images, its list, server, profile and tag file paths, the server and profile it targets, its
 * tags, and flags for each step that has been done. Log appends time-stamped lines to one file,
 * and LogTime writes a separator line that marks the start of a run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using DbCapExport;

namespace DbArchiveExport
{
    /// <summary>A document waiting in an export folder: its list, server, profile and tag files and what became of it.</summary>
    public class DocExportInfo
    {
        public string Batch = "";
        public string DocumentName = "";
        public string Batch_DocumentName = "";
        public string Folder = "";
        public List<string> ImageName = new List<string>();
        public DOCTYPE DocType = DOCTYPE.DL;
        public int Pages;
        public int Sides;
        public bool Export;
        public string PathDocName_DL = "";
        public string PathDocName_SL = "";
        public string PathDocName_PL = "";
        public string PathDocName_TAG = "";
        public string Server = "";
        public string Port = "";
        public string ServerType = "";
        public string ScanProfile = "";
        public string DbcProfile = "";
        public TagContainer Tags = new TagContainer();
        public string Status = "";
        public bool DbcFilesTransferred;
        public bool DbcDeposited;
        public bool Deleted;
    }

    /// <summary>The export log: time-stamped lines appended to its file.</summary>
    public class Log
    {
        /// <summary>
        /// The file is opened anew for each line, so no handle is held between writes.
        /// </summary>
        private readonly string fileName;

        public Log(string fileName)
        {
            this.fileName = fileName;
        }

        public void LogError(string msg)
        {
            Write(msg);
        }

        /// <summary>Marks the start of a run.</summary>
        public void LogTime()
        {
            // The separator carries the date, while each line written also gets its own stamp from
            // Write.
            Write("---------- " + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " ----------");
        }

        private void Write(string line)
        {
            // An IOException while appending is dropped, so that line is lost but the caller
            // carries on; any other exception still reaches the caller.
            try
            {
                File.AppendAllText(fileName, "[" + DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss") + "]: " + line + Environment.NewLine);
            }
            catch (IOException)
            {
            }
        }
    }
}
