/*
 * Checks the fax queue from the client's side. Each job runs in a child process through Host.Run
 * and connects with Host.Connect. It then writes request files into SolviFenConstants.WorkDir,
 * hands them to FaxBC.FaxSendRequest and reads the queue back with ReadFaxQueue, printing
 * name=value lines that its fact compares in order. SendJob follows two faxes through five reads,
 * then stops, requeues and cancels them. FilterJob checks the four display filters, and StatusJob
 * maps single status codes to texts without any connection.
 */
using System.Collections.Generic;
using System.IO;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using Xunit;

namespace SolviFen.Tests
{
    /// <summary>The fax queue through FaxBC on the fax server stand-in: send, the states a fax goes through, resend, cancel.</summary>
    public class QueueTests
    {
        /// <summary>
        /// ReadFaxQueue fills two queues: all gets the faxes matched by the status string, and
        /// shown gets those that also pass filter. On a false return the level is printed and shown
        /// is still returned.
        /// </summary>
        static FaxQueue Read(string filter)
        {
            int level = 0;
            string message = "";
            FaxQueue all = new FaxQueue(), shown = new FaxQueue();
            if (!new FaxBC().ReadFaxQueue(SolviFenConstants.hServer, "Pp0123456789CxXfF+-EL=", ref level, ref message, ref all, filter, ref shown))
                Host.Print("read error", level);
            return shown;
        }

        static void Send(string fileId, string request)
        {
            // FaxSendRequest is given the folder and the id rather than a path, so the request
            // must be named fileId.REQ inside WorkDir.
            File.WriteAllText(Path.Combine(SolviFenConstants.WorkDir, fileId + ".REQ"), request);
            // Prints what FaxSendRequest returns; for SendJob's two-record request the fact
            // expects 2, one per recipient.
            Host.Print("queued", new FaxBC().FaxSendRequest(SolviFenConstants.hServer, SolviFenConstants.WorkDir, fileId));
        }

        public static void SendJob(string[] args)
        {
            Host.Connect();
            File.WriteAllText("report.txt", "Figures");
            // Alice's company holds quotes and a backslash, which come back unchanged at company=.
            // Bob's number is not numeric, and the fact expects his fax to retry and then fail.
            Send("00000001", "REQ:1.1\r\n:Report\r\ncAlice\r\nn01234 567890\r\nbAcme \"Ltd\" \\ Co\r\n+report.txt\r\n-\r\ncBob\r\nnnot a number\r\n");
            // Each of the five reads shows the faxes one state further on. Alice goes Converting,
            // Sending, then OK with 1 page. Bob retries twice, then fails with the maximum-retries
            // reason. Fewer reads would stop before Bob's failure.
            for (int step = 1; step <= 5; step++)
                foreach (Fax fax in Read("Pp0123456789CxXfF+-EL="))
                    Host.Print(step + ":" + fax.ToName, fax.FaxStatus + "/" + fax.Fail + "/" + fax.Pages);
            // Filter "-" gives Alice's fax first, and its company is printed to show that the
            // escaped text comes back intact.
            Host.Print("company", Read("-")[0].Company);
            FaxBC bc = new FaxBC();
            // Stop on handle 0 returns 0. Again and Cancel on 2 return 1, and that fax then reads
            // as Queued, then Cancelled. Cancelling 1, the fax that was sent, returns 0.
            Host.Print("stop", bc.DbCSFaxStop(SolviFenConstants.hServer, 0));
            Host.Print("again", bc.DbCSFaxAgain(SolviFenConstants.hServer, 2));
            Host.Print("after again", Read("CL")[0].FaxStatus);
            Host.Print("cancel", bc.DbCSFaxCancel(SolviFenConstants.hServer, 2));
            Host.Print("after cancel", Read("xX")[0].FaxStatus);
            Host.Print("cancel sent", bc.DbCSFaxCancel(SolviFenConstants.hServer, 1));
        }

        [Fact]
        public void QueuedFaxes_AreSentOrRetriedThenFailed_AndCanBeQueuedAgainAndCancelled()
        {
            Assert.Equal(new[] {
                "queued=2",
                "1:Alice=Converting//0", "1:Bob=Converting//0",
                "2:Alice=Sending//1", "2:Bob=Sending//0",
                "3:Alice=OK//1", "3:Bob=Retrying//0",
                "4:Alice=OK//1", "4:Bob=Retrying//0",
                "5:Alice=OK//1", "5:Bob=Failed/Failed after maximum retries/0",
                "company=Acme \"Ltd\" \\ Co",
                "stop=0", "again=1", "after again=Queued", "cancel=1", "after cancel=Cancelled", "cancel sent=0" },
                Host.Run("QueueTests.SendJob"));
        }

        public static void FilterJob(string[] args)
        {
            Host.Connect();
            // Only the first id starts with this client's node; the other two ids differ, and the
            // gSales line marks one of them as shared, which the four filters below tell apart.
            Send("00000001", "cOwn\r\nn555 0001\r\n");
            Send("00700001", "cOther node, shared\r\nn555 0002\r\ngSales\r\n");
            Send("00700002", "cOther node\r\nn555 0003\r\n");
            FaxBC bc = new FaxBC();
            for (int filter = 1; filter <= 4; filter++)
            {
                // Read builds its own FaxBC, yet the chosen filter still applies, so
                // SetDisplayFilter keeps it beyond this instance.
                bc.SetDisplayFilter(filter);
                List<string> names = new List<string>();
                foreach (Fax fax in Read("Pp0123456789CxXfF+-EL=")) names.Add(fax.ToName);
                Host.Print("filter " + filter, string.Join(",", names));
            }
        }

        [Fact]
        public void DisplayFilter_ShowsOwnNode_OtherNodesShared_Both_OrAll()
        {
            Assert.Equal(new[] { "queued=1", "queued=1", "queued=1",
                "filter 1=Own", "filter 2=Other node, shared", "filter 3=Own,Other node, shared", "filter 4=Own,Other node, shared,Other node" },
                Host.Run("QueueTests.FilterJob"));
        }

        public static void StatusJob(string[] args)
        {
            FaxBC bc = new FaxBC();
            // Per the fact below: 1 and 2 give Retrying, 0 and 3 give Processing, and an unknown
            // code such as ? gives an empty string.
            foreach (string code in new[] { "-", "C", "+", "f", "x", "p", "P", "E", "L", "1", "2", "0", "3", "?" })
                Host.Print(code, bc.InterpretStatus(code));
        }

        [Fact]
        public void InterpretStatus_MapsCodes_RetriesOneAndTwo_OtherNumbersProcessing_UnknownEmpty()
        {
            Assert.Equal(new[] { "-=OK", "C=Queued", "+=Failed", "f=Failed", "x=Cancelled", "p=Converting", "P=Sending", "E=Incomplete",
                "L=On Hold", "1=Retrying", "2=Retrying", "0=Processing", "3=Processing", "?=" }, Host.Run("QueueTests.StatusJob"));
        }
    }
}
