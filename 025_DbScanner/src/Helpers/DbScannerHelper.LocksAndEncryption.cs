/*
 * Protects scan batches and export folders with passphrase-based encryption, guards batch access
 * through lock files, and builds the DataTable schemas for batches, documents, pages, profiles and
 * destinations. A batch operation takes a lock through BatchLockedForSecurityOp and shows a
 * passphrase dialog in a loop. It then opens an RC5 session handle from the passphrase, writes or
 * checks a test-pattern file named after the batch with ".rc5", and moves each document and page
 * image between its plain name and the same name prefixed with "~", before the lock file is
 * deleted. BatchEncrypted treats the existence of that ".rc5" file as the sole sign of encryption.
 * The static gbCurrentBatchName, gbPassPhrase and gbPassNote are shared state that these paths
 * set.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Data;
using DbScanner.BusinessEntities;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Globalization;
using SyriRia;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        #region Methods
        /// <summary>
        /// Offers to encrypt the batch held in gbCurrentBatchName, and only when the registry
        /// warning setting is nonzero. With bForce that batch is always handled; otherwise only
        /// when its name equals b.Name, ignoring case. EncryptBatchProcess returns 1 on success, 0
        /// for no batch, already encrypted or a dismissed dialog, and a negative value on failure.
        /// Only a negative result shows errMsg here. bCancel is passed straight through, so the
        /// caller sees whether the user pressed Cancel.
        /// </summary>
        public static void PreviousBatchEncryptionCheck(bool bForce, Batch b, ref bool bCancel)
        {
            // A value of 0, which is also the default when the setting is absent, switches the
            // whole check off.
            int lWarning = RegEdit.GetSetting(HKEY_LOCAL_MACHINE, EncryptionWarning, 0);
            if (lWarning == 0)
            {
                return;
            }

            // The level defaults to 0 and is handed unchanged to the encryption dialog.
            int lEncLevel = RegEdit.GetSetting(HKEY_LOCAL_MACHINE, EncryptionLevel, 0);
            bool bPreviousBatchSame = false;

            Batch preBatch = gbCurrentBatchName;
            if (preBatch != null)
            {
                if (bForce)
                {
                    bPreviousBatchSame = true;
                }
                else
                {
                    // Case-insensitive, so "Batch1" and "BATCH1" count as the same batch.
                    if (String.Compare(b.Name, preBatch.Name, true) == 0)
                    {
                        bPreviousBatchSame = true;
                    }
                }

                if (bPreviousBatchSame)
                {
                    if (!BatchEncrypted(preBatch))
                    {
                        string errMsg = string.Empty;
                        string strMsg = string.Format(MessageFactory.GetString("Secure_Previous_Batch"), preBatch.Name);
                        int iRetVal = EncryptBatchProcess(preBatch, strMsg, lEncLevel, ref bCancel, ref errMsg);
                        if (iRetVal <= 0)
                        {
                            if (iRetVal < 0)
                            {
                                MessageBoxEx.ShowInformationMessage(errMsg, ApplicationName);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Makes b the current batch, decrypting it first when its ".rc5" file exists.
        /// DecryptBatchProcess returns 0 for no batch or a closed dialog, and -1 when the lock
        /// cannot be taken. In both cases this returns false and leaves gbCurrentBatchName
        /// unchanged, and only -1 shows errMsg. An unencrypted batch is stored directly, and so is
        /// a null b, because BatchEncrypted returns false for null.
        /// </summary>
        public static bool CurrentBatchEncryptionCheck(Batch b)
        {
            if (BatchEncrypted(b))
            {
                // Ask the user to decrypt it.

                string errMsg = string.Empty;
                int iRetVal = DecryptBatchProcess(b, ref errMsg);

                if (iRetVal <= 0)
                {
                    if (iRetVal == -1)
                    {
                        // Error while decrypting;
                        MessageBoxEx.ShowInformationMessage(errMsg, ApplicationName);
                    }
                    return false;
                }
            }
            // Reached only after a successful decryption or when no ".rc5" file exists;
            // PreviousBatchEncryptionCheck later compares against this value.
            gbCurrentBatchName = b;
            return true;
        }

        /// <summary>
        /// Returns true only when CurrentSessionOwnsLock returns exactly 1; a result of 0 or a
        /// negative value gives false. The owner, program, port and timestamp it fills in are not
        /// used here.
        /// </summary>
        public static bool BatchLockedByCurrentUser(string batchName)
        {
            LockFile lockFile = new LockFile();
            lockFile.SetLockBatchId(DbScannerSetting, batchName);

            string owner = "";
            string program = "";
            int port = 0;
            string Timestamp = "";

            int ret = lockFile.CurrentSessionOwnsLock(ref owner, ref program, ref port, ref Timestamp);

            if (ret == 1)
                return true;
            return false;
        }
        /// <summary>
        /// Loads the events file from DbScannerSetting on every call and returns whatever AddRecord
        /// reports for the new record.
        /// </summary>
        public static bool BatchRecordEditingEvent(string batchId, string msg)
        {
            EventsFile eventsFile = new EventsFile();
            eventsFile.LoadEventsFile(DbScannerSetting);

            return eventsFile.AddRecord(batchId, msg);
        }

        /// <summary>
        /// Linear search of _batches by name, ignoring case; an empty list gives false.
        /// </summary>
        public static bool BatchExists(string batchName)
        {
            foreach (Batch curBatch in _batches)
            {
                if (String.Compare(curBatch.Name, batchName, true) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Returns true, after showing an error dialog captioned with strBatchMsg, only when the
        /// ownership check returns 0. In that case the owner details fill the message. A result of
        /// 1 or a negative value returns false with no message.
        /// </summary>
        public static bool BatchLocked(string strBatchID, string strBatchMsg)
        {
            LockFile lockFile = new LockFile();
            lockFile.SetLockBatchId(DbScannerSetting, strBatchID);

            string strOwner = "";
            string strProgram = "";
            int port = 0;
            string strTimestamp = "";

            int ret = lockFile.CurrentSessionOwnsLock(ref strOwner, ref strProgram, ref port, ref strTimestamp);

            if (ret == 0)
            {
                // The format string receives owner, program and port as its three arguments, in
                // that order; the timestamp is not shown.
                string strLock = string.Format(MessageFactory.GetString("Lock_Details"), strOwner, strProgram, port);
                string strMsg = MessageFactory.GetString("Batch_Open_Error") + Environment.NewLine;
                strMsg += strLock;

                MessageBoxEx.ShowErrorMessage(strMsg, strBatchMsg);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns true when it created the lock file, meaning the caller now holds the lock and
        /// must call DeleteLockFile on this same instance on every later exit; the ref parameter
        /// hands that instance back. On false, errMsg explains why: 0 means another owner holds the
        /// lock, -1 means an access error, and a positive value means this session already holds
        /// it, which is still refused.
        /// </summary>
        public static bool BatchLockedForSecurityOp(Batch batch, ref LockFile lockFile, ref string errMsg)
        {
            lockFile.SetLockBatchId(DbScannerSetting, batch.Name);
            if (String.IsNullOrEmpty(lockFile.FileName))
            {
                errMsg = MessageFactory.GetString("Batch_LockFile_UnexpectedError");
            }

            // The same "Encrypting_Batch" text is passed to CreateLockFile for decryption as well
            // as encryption.
            string strBatchMsg = string.Format(MessageFactory.GetString("Encrypting_Batch"), batch.Name);
            string strOwner = "";
            string strProgram = "";
            string strTimestamp = "";
            int port = 0;
            int ret = 0;

            if (!lockFile.CreateLockFile(strBatchMsg))
            {
                // Consulted only after creation failed, to tell a foreign lock from an access
                // error or this session's own lock.
                ret = lockFile.CurrentSessionOwnsLock(ref strOwner, ref strProgram, ref port, ref strTimestamp);
                if (ret <= 0)
                {
                    if (ret == 0)
                    {
                        string strLock = string.Format(MessageFactory.GetString("Lock_Details"), strOwner, strProgram, port);
                        errMsg = MessageFactory.GetString("Batch_Open_Error") + Environment.NewLine;
                        errMsg += strLock;
                    }
                    else if (ret == -1)
                    {
                        errMsg = MessageFactory.GetString("Batch_Access_Error");
                    }
                }
                else
                {
                    // A positive result means the current session already owns the lock, for
                    // example because the batch is open here, and the operation is still refused.
                    errMsg = MessageFactory.GetString("Batch_Currently_Opened_Warning");
                }

                return false;
            }

            return true;
        }

        /// <summary>
        /// For Path "C:\Scan" and Name "B1" this checks "C:\Scan\B1.rc5". EncryptBatch and
        /// EncryptCollectionImages create that file and DecryptBatchProcess deletes it, so the
        /// check tracks those calls.
        /// </summary>
        public static bool BatchEncrypted(Batch batch)
        {
            if (batch != null)
            {
                string name = Path.Combine(batch.Path, batch.Name) + ".rc5";

                if (File.Exists(name))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion Methods
        #region Encryption/Decryption Functions
        /// <summary>
        /// Encrypts every batch in the list that has no ".rc5" file yet, reusing one frmEncrypt
        /// dialog. For each batch it takes the lock, then either prompts or, once ApplyToAll was
        /// chosen, reuses the passphrase and note from the last prompt. Batches whose lock cannot
        /// be taken are skipped silently. A failed encryption or note write shows the error,
        /// releases the lock, closes the form and returns false, and batches already processed stay
        /// encrypted. Cancel sets bCancel and returns false.
        /// </summary>
        public static bool EncryptBatches(List<Batch> batches, int lEncLevel, ref bool bCancel)
        {
            bool applyToAll = false;
            string caption = string.Empty;
            string passPhrase = string.Empty;
            string note = string.Empty;
            string noteFile = string.Empty;

            // One form instance serves all iterations, so its ApplyToAll and PassNote values carry
            // over between batches.
            frmEncrypt frm = new frmEncrypt(caption, lEncLevel, true);

            string errMsg = string.Empty;
            LockFile lockFile;
            bool bCorrectPass;
            DialogResult result;

            foreach (Batch batch in batches)
            {
                if (!BatchEncrypted(batch))
                {
                    errMsg = string.Empty;

                    lockFile = new LockFile();
                    // errMsg from a failed lock attempt is dropped and the batch is left
                    // untouched.
                    if (!BatchLockedForSecurityOp(batch, ref lockFile, ref errMsg))
                        continue;

                    if (applyToAll)
                    {
                        if (!EncryptBatch(batch, passPhrase, ref errMsg))
                        {
                            MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                            lockFile.DeleteLockFile();
                            frm.Close();
                            return false;
                        }
                        noteFile = Path.Combine(batch.Path, batch.Name) + "_note.txt";
                        // Short-circuit: when the form's PassNote is empty no note file is
                        // written; otherwise the note captured at the last prompt is written.
                        if (String.IsNullOrEmpty(frm.PassNote) || WriteNote(noteFile, note, ref errMsg))
                        {
                            lockFile.DeleteLockFile();
                            continue;
                        }

                        MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                        lockFile.DeleteLockFile();
                        frm.Close();
                        return false;
                    }
                    else
                    {
                        caption = string.Format(MessageFactory.GetString("Secure_Batches_ScanningArea"), batch.Name);
                        frm.Text = caption;
                        // The note field is prefilled with _username at each prompt.
                        frm.PassNote = _username;
                        bCorrectPass = false;

                        // A failed encryption after OK returns false instead of prompting again. A
                        // dialog result other than OK or Cancel breaks out with bCorrectPass
                        // false, which leaves the batch unencrypted while its lock is still
                        // released below.
                        do
                        {
                            result = frm.ShowDialog();
                            if (result == DialogResult.OK)
                            {
                                if (!EncryptBatch(batch, frm.PassPhrase, ref errMsg))
                                {
                                    MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                                    lockFile.DeleteLockFile();
                                    frm.Close();
                                    return false;
                                }

                                passPhrase = frm.PassPhrase;
                                note = frm.PassNote;
                                bCorrectPass = true;
                            }
                            else if (result == DialogResult.Cancel)
                            {
                                bCancel = true;
                                lockFile.DeleteLockFile();
                                frm.Close();
                                return false;
                            }
                            else
                            {
                                break;
                            }
                        } while (!bCorrectPass);

                        noteFile = Path.Combine(batch.Path, batch.Name) + "_note.txt";

                        if (bCorrectPass)
                        {
                            if (!applyToAll)
                            {
                                // Read only after a successful prompt; once true it stays true for
                                // every remaining batch in the list.
                                applyToAll = frm.ApplyToAll;
                            }

                            // Records the last passphrase and note used so they remain available
                            // after this call.
                            gbPassPhrase = passPhrase;
                            gbPassNote = note;
                            if (!String.IsNullOrEmpty(frm.PassNote) && !WriteNote(noteFile, note, ref errMsg))
                            {
                                MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                                lockFile.DeleteLockFile();
                                frm.Close();
                                return false;
                            }
                        }

                        lockFile.DeleteLockFile();
                    }
                }
            }

            frm.Close();
            return true;
        }

        /// <summary>
        /// Encrypts the image files of each immediate subfolder of strPath, and returns true when
        /// strPath does not exist. A subfolder counts as encrypted when it holds "&lt;name&gt;.rc5"
        /// named after itself. Its files come from the ".dl" lists it contains. The prompt and
        /// ApplyToAll flow matches EncryptBatches, but no lock files are taken. Failures show a
        /// message, close the form and return false, and Cancel also sets bCancel.
        /// </summary>
        public static bool EncryptFolders(string strPath, int lEncLevel, ref bool bCancel, ref string errMsg)
        {
            // Get all the folders from strPath;
            if (Directory.Exists(strPath))
            {
                // Only direct children are listed; nested folders are not visited.
                string[] folders = Directory.GetDirectories(strPath);
                if (folders != null)
                {
                    if (folders.Length > 0)
                    {
                        bool applyToAll = false;
                        string caption = string.Empty;
                        string passPhrase = string.Empty;
                        string note = string.Empty;
                        string noteFile = string.Empty;

                        frmEncrypt frm = new frmEncrypt(caption, lEncLevel, true);

                        DirectoryInfo dlFolderInfo = null;
                        string strBackupFile = string.Empty;
                        List<string> fileNames = new List<string>();
                        bool bCorrectPass;
                        DialogResult result;

                        foreach (string subFolder in folders)
                        {
                            dlFolderInfo = new DirectoryInfo(subFolder);
                            // For subFolder "D:\Export\Job7" this gives "D:\Export\Job7\Job7.rc5".
                            strBackupFile = Path.Combine(subFolder, dlFolderInfo.Name) + ".rc5";

                            if (!File.Exists(strBackupFile))
                            {
                                // Get the files; Encrypt all;
                                fileNames = GetFileToEncrypt(dlFolderInfo, ref errMsg);

                                // A null list (a ".dl" file could not be read) or an empty one
                                // skips the folder without a message, leaving the read error in
                                // errMsg.
                                if ((fileNames != null) && (fileNames.Count > 0))
                                {
                                    if (applyToAll)
                                    {
                                        if (!EncryptCollectionImages(fileNames, strBackupFile, passPhrase, ref errMsg))
                                        {
                                            MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                                            frm.Close();
                                            return false;
                                        }
                                        noteFile = Path.Combine(subFolder, dlFolderInfo.Name) + "_note.txt";

                                        if (String.IsNullOrEmpty(frm.PassNote) || WriteNote(noteFile, note, ref errMsg))
                                            continue;

                                        MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                                        frm.Close();
                                        return false;
                                    }
                                    else
                                    {
                                        caption = string.Format(MessageFactory.GetString("Secure_Batches_ExportArea"), dlFolderInfo.Name);
                                        frm.Text = caption;
                                        frm.PassNote = _username;
                                        bCorrectPass = false;

                                        do
                                        {
                                            result = frm.ShowDialog();
                                            if (result == DialogResult.OK)
                                            {
                                                if (!EncryptCollectionImages(fileNames, strBackupFile, frm.PassPhrase, ref errMsg))
                                                {
                                                    MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                                                    frm.Close();
                                                    return false;
                                                }

                                                passPhrase = frm.PassPhrase;
                                                note = frm.PassNote;
                                                bCorrectPass = true;
                                            }
                                            else if (result == DialogResult.Cancel)
                                            {
                                                bCancel = true;
                                                frm.Close();
                                                return false;
                                            }
                                            else
                                            {
                                                break;
                                            }
                                        } while (!bCorrectPass);

                                        noteFile = Path.Combine(subFolder, dlFolderInfo.Name) + "_note.txt";

                                        if (bCorrectPass)
                                        {
                                            if (!applyToAll)
                                            {
                                                applyToAll = frm.ApplyToAll;
                                            }

                                            gbPassPhrase = passPhrase;
                                            gbPassNote = note;
                                            if (!String.IsNullOrEmpty(frm.PassNote) && !WriteNote(noteFile, note, ref errMsg))
                                            {
                                                MessageBoxEx.ShowErrorMessage(errMsg, ApplicationName);
                                                frm.Close();
                                                return false;
                                            }
                                        }
                                    }
                                }
                            }
                        } // End For;
                    } // End If folders.Length > 0;
                } // End If folders != null;
            } // End If folder exists;
            return true;
        }

        /// <summary>
        /// Encrypts one batch with its own dialog. It returns 1 on success, and 0 for a null batch,
        /// an already encrypted batch, or a dialog closed by Cancel or any other result. It returns
        /// -2 when the lock cannot be taken, after showing the message. Unlike EncryptBatches, a
        /// failed encryption shows the error and prompts again. The lock is released on both the 1
        /// and 0 paths.
        /// </summary>
        public static int EncryptBatchProcess(Batch batch, string strCaption, int lEncLevel, ref bool bCancel, ref string strErrMsg)
        {
            if (batch == null)
            {
                return 0;  //'Failure, the batch does not exist.
            }
            if (BatchEncrypted(batch))
            {
                MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("Batch_Encrypted"), ApplicationName);
                return 0;  //'Failure, the batch is already encrypted; 
            }

            LockFile lockFile = new LockFile();

            if (!BatchLockedForSecurityOp(batch, ref lockFile, ref strErrMsg))
            {
                MessageBoxEx.ShowErrorMessage(strErrMsg, ApplicationName);
                return -2;  //'Failure, the batch is locked
            }

            string strCapMsg = string.Format(MessageFactory.GetString("Secure_Batch"), batch.Name);
            // The third argument is false here, whereas the batch and folder loops pass true.
            frmEncrypt frm = new frmEncrypt(strCapMsg, lEncLevel, false);
            frm.PassNote = _username;
            bool bCorrectPass = false;
            DialogResult result;

            do
            {
                result = frm.ShowDialog();
                if (result == DialogResult.OK)
                {
                    // On failure the loop repeats, so the dialog returns until encryption succeeds
                    // or the user closes it.
                    if (EncryptBatch(batch, frm.PassPhrase, ref strErrMsg))
                    {
                        bCorrectPass = true;
                    }
                    else
                    {
                        MessageBoxEx.ShowErrorMessage(strErrMsg, ApplicationName);
                    }
                }
                else if (result == DialogResult.Cancel)
                {
                    bCancel = true;
                    break;
                }
                else
                {
                    break;
                }
            } while (!bCorrectPass);

            string note = Path.Combine(batch.Path, batch.Name) + "_note.txt";

            frm.Close();

            if (bCorrectPass)
            {
                gbPassPhrase = frm.PassPhrase;
                gbPassNote = frm.PassNote;
                // A failed note write is only reported; the batch is already encrypted and 1 is
                // still returned.
                if (!String.IsNullOrEmpty(frm.PassNote) && !WriteNote(note, frm.PassNote, ref strErrMsg))
                {
                    MessageBoxEx.ShowErrorMessage(strErrMsg, ApplicationName);
                }
                lockFile.DeleteLockFile();
                return 1;
            }
            else
            {
                lockFile.DeleteLockFile();
                return 0;
            }
        }

        /// <summary>
        /// Decrypts one batch. It returns 1 once all images are restored and the ".rc5" and note
        /// files are deleted. It returns 0 for a null batch, a batch with no ".rc5" file (after a
        /// message), or a dialog closed without success. It returns -1 when the lock cannot be
        /// taken, with the reason left in strErrMsg for the caller to show. The lock is released on
        /// the 0 and 1 paths.
        /// </summary>
        public static int DecryptBatchProcess(Batch batch, ref string strErrMsg)
        {
            if (batch == null)
            {
                return 0;
            }
            if (!BatchEncrypted(batch))
            {
                string msg = MessageFactory.GetString("Batch_Decrypted");
                MessageBoxEx.ShowInformationMessage(msg, ApplicationName);
                return 0;
            }

            LockFile lockFile = new LockFile();
            if (!BatchLockedForSecurityOp(batch, ref lockFile, ref strErrMsg))
            {
                return -1;
            }

            frmDecrypt frm = new frmDecrypt(batch);
            string backupFile = Path.Combine(batch.Path, batch.Name) + ".rc5";
            string noteFile = Path.Combine(batch.Path, batch.Name) + "_note.txt";
            string note = string.Empty;

            // A missing note file yields the "Unable_Open_NoteFile" warning, which happens
            // whenever the batch was encrypted with an empty note.
            if (!ReadNote(noteFile, ref note, ref strErrMsg))
            {
                MessageBoxEx.ShowWarningMessage(strErrMsg, ApplicationName);
            }
            else
            {
                frm.Note = note;
            }

            bool bCorrectPass = false;
            // Each OK tries the passphrase; a failure shows the error inside the dialog and asks
            // again, and any other result ends the loop.
            while (frm.ShowDialog() == DialogResult.OK)
            {
                if (DecryptBatch(batch, frm.PassPhrase, ref strErrMsg))
                {
                    bCorrectPass = true;
                    break;
                }
                else
                {
                    if (!String.IsNullOrEmpty(strErrMsg))
                    {
                        frm.SetError(strErrMsg);
                    }
                    else
                    {
                        // Fallback text when the failed attempt left strErrMsg empty.
                        frm.SetError(MessageFactory.GetString("Batch_Encrypt_Correct_Pass_Phrase"));
                    }
                }
            }

            frm.Close();

            if (!bCorrectPass)
            {
                lockFile.DeleteLockFile();
                return 0;
            }
            else
            {
                // Deleting the marker makes BatchEncrypted report false from now on; it happens
                // only after every image was decrypted.
                if (File.Exists(backupFile))
                {
                    File.Delete(backupFile);
                }

                if (File.Exists(noteFile))
                {
                    File.Delete(noteFile);
                }

                lockFile.DeleteLockFile();

                return 1;
            }
        }

        /// <summary>
        /// Checks the passphrase against the test pattern in the ".rc5" file before any image is
        /// touched, so a wrong passphrase returns false with no file changed. Each step returns
        /// false at its first failure, with errMsg set by the step that failed.
        /// </summary>
        private static bool DecryptBatch(Batch batch, string password, ref string errMsg)
        {
            string backupFile = Path.Combine(batch.Path, batch.Name) + ".rc5";

            int hRC5 = CreateRC5Session(password, ref errMsg);
            if (hRC5 == 0)
            {
                //failure
                return false;
            }

            int success = VerifyRC5Password(hRC5, backupFile, ref errMsg);
            if (success == 0)
            {
                return false;
            }

            if (!DecryptBatchDocsImages(batch, hRC5, ref errMsg))
            {
                return false;
            }

            TerminateRC5Session(hRC5);

            return true;
        }

        /// <summary>
        /// Writes the ".rc5" test pattern first, so BatchEncrypted reports the batch as encrypted
        /// from that point, and then encrypts each document and page image with the same session.
        /// </summary>
        private static bool EncryptBatch(Batch batch, string password, ref string errMsg)
        {
            string passFile = Path.Combine(batch.Path, batch.Name) + ".rc5";

            int hRC5 = CreateRC5Session(password, ref errMsg);
            if (hRC5 == 0)
            {
                // error
                return false;
            }

            int success = CreateRC5PasswordPattern(hRC5, passFile, ref errMsg);
            if (success == 0)
            {
                return false;
            }

            if (!EncryptBatchDocsImages(batch, hRC5, ref errMsg))
            {
                return false;
            }

            TerminateRC5Session(hRC5);

            return true;
        }

        /// <summary>
        /// Writes a test pattern to passFile, then encrypts each listed file that exists into the
        /// same folder with a "~" prefix and deletes the original. For example,
        /// "D:\Export\Job7\p1.tif" becomes "D:\Export\Job7\~p1.tif". Listed names with no file are
        /// skipped, and the first failing file stops the loop with "Encrypt_File_Fail".
        /// </summary>
        private static bool EncryptCollectionImages(List<string> fileNames, string passFile, string password, ref string errMsg)
        {
            int hRC5 = CreateRC5Session(password, ref errMsg);
            if (hRC5 == 0)
            {
                // error
                return false;
            }

            int success = CreateRC5PasswordPattern(hRC5, passFile, ref errMsg);
            if (success == 0)
            {
                return false;
            }

            string encryptFile = string.Empty;
            string rawFile = string.Empty;
            foreach (string fileName in fileNames)
            {
                if (File.Exists(fileName))
                {
                    rawFile = fileName;
                    encryptFile = Path.Combine(Path.GetDirectoryName(fileName), "~" + Path.GetFileName(fileName));
                    success = RC5EncryptFile(hRC5, rawFile, encryptFile);
                    if (success == 0)
                    {
                        errMsg = MessageFactory.GetString("Encrypt_File_Fail");
                        return false;
                    }
                    File.Delete(rawFile);
                }
            }

            TerminateRC5Session(hRC5);

            return true;
        }

        /// <summary>
        /// Walks the documents in order, handling each document's own scan image and then its
        /// pages, and stops at the first failure. Files already restored stay restored. Every path
        /// is resolved against doc.ParentBatch.Path.
        /// </summary>
        private static bool DecryptBatchDocsImages(Batch batch, int hRC5, ref string errMsg)
        {
            foreach (Document doc in batch.Documents)
            {
                if (!DecryptScanImage(doc.ParentBatch.Path, doc.ScanImage, hRC5, ref errMsg))
                {
                    return false;
                }

                if (!DecryptDocPagesImages(doc, hRC5, ref errMsg))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Mirror of DecryptBatchDocsImages: each document's scan image, then its pages, stopping
        /// at the first failure and leaving earlier files encrypted.
        /// </summary>
        private static bool EncryptBatchDocsImages(Batch batch, int hRC5, ref string errMsg)
        {
            foreach (Document doc in batch.Documents)
            {
                if (!EncryptScanImage(doc.ParentBatch.Path, doc.ScanImage, hRC5, ref errMsg))
                {
                    return false;
                }

                if (!EncryptDocPagesImages(doc, hRC5, ref errMsg))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Decrypts every page image of doc, stopping at the first failure.
        /// </summary>
        private static bool DecryptDocPagesImages(Document doc, int hRC5, ref string errMsg)
        {
            foreach (Page page in doc.Pages)
            {
                if (!DecryptScanImage(doc.ParentBatch.Path, page.ScanImage, hRC5, ref errMsg))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Encrypts every page image of doc, stopping at the first failure.
        /// </summary>
        private static bool EncryptDocPagesImages(Document doc, int hRC5, ref string errMsg)
        {
            foreach (Page page in doc.Pages)
            {
                if (!EncryptScanImage(doc.ParentBatch.Path, page.ScanImage, hRC5, ref errMsg))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Restores the front image and, when named, the back image from their "~" copies, deleting
        /// each "~" file after a successful decryption. A missing "~" file is treated as already
        /// done and skipped. A null si returns false, which aborts the whole batch decryption. Any
        /// exception becomes "Decrypt_File_Fail".
        /// </summary>
        private static bool DecryptScanImage(string pathName, ScanImage si, int hRC5, ref string errMsg)
        {
            if (si == null)
            {
                return false;
            }

            try
            {
                string encryptFile = Path.Combine(pathName, "~" + si.FrontFileName);
                string rawFile = Path.Combine(pathName, si.FrontFileName);
                int success = 0;
                if (File.Exists(encryptFile))
                {
                    success = RC5DecryptFile(hRC5, encryptFile, rawFile);
                    if (success == 0)
                    {
                        errMsg = MessageFactory.GetString("Decrypt_File_Fail");
                        return false;
                    }
                    File.Delete(encryptFile);
                }

                // The back side is optional; an empty BackFileName skips it.
                if (!String.IsNullOrEmpty(si.BackFileName))
                {
                    encryptFile = Path.Combine(pathName, "~" + si.BackFileName);
                    rawFile = Path.Combine(pathName, si.BackFileName);

                    if (File.Exists(encryptFile))
                    {
                        success = RC5DecryptFile(hRC5, encryptFile, rawFile);
                        if (success == 0)
                        {
                            errMsg = MessageFactory.GetString("Decrypt_File_Fail");
                            return false;
                        }
                        File.Delete(encryptFile);
                    }
                }
            }
            catch
            {
                errMsg = MessageFactory.GetString("Decrypt_File_Fail");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Mirror of DecryptScanImage: each plain file that exists is encrypted to its "~" name and
        /// then deleted. A plain file that is missing is skipped, so images handled by an earlier
        /// run are not touched again. A null si returns false, and any exception becomes
        /// "Encrypt_File_Fail".
        /// </summary>
        private static bool EncryptScanImage(string pathName, ScanImage si, int hRC5, ref string errMsg)
        {
            if (si == null)
            {
                return false;
            }

            try
            {
                string encryptFile = Path.Combine(pathName, "~" + si.FrontFileName);
                string rawFile = Path.Combine(pathName, si.FrontFileName);
                int success = 0;
                if (File.Exists(rawFile))
                {
                    success = RC5EncryptFile(hRC5, rawFile, encryptFile);
                    if (success == 0)
                    {
                        errMsg = MessageFactory.GetString("Encrypt_File_Fail");
                        return false;
                    }
                    File.Delete(rawFile);
                }

                if (!String.IsNullOrEmpty(si.BackFileName))
                {
                    encryptFile = Path.Combine(pathName, "~" + si.BackFileName);
                    rawFile = Path.Combine(pathName, si.BackFileName);

                    if (File.Exists(rawFile))
                    {
                        success = RC5EncryptFile(hRC5, rawFile, encryptFile);
                        if (success == 0)
                        {
                            errMsg = MessageFactory.GetString("Encrypt_File_Fail");
                            return false;
                        }
                        File.Delete(rawFile);
                    }
                }
            }
            catch
            {
                errMsg = MessageFactory.GetString("Encrypt_File_Fail");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Deletes an existing target first so the encrypted output starts fresh, then encrypts and
        /// removes the raw file only if encryption reported success.
        /// </summary>
        private static bool EncryptFile(int hRC5, string rawName, string encryptName, ref string errMsg)
        {
            if (File.Exists(encryptName))
            {
                File.Delete(encryptName);
            }
            int iSuccess = 0;
            iSuccess = RC5EncryptFile(hRC5, rawName, encryptName);

            if (iSuccess == 0)
            {
                errMsg = MessageFactory.GetString("Encrypt_File_Fail");
                return false;
            }

            File.Delete(rawName);

            return true;
        }

        /// <summary>
        /// Fills note with the whole file text and returns true. A missing file and a read
        /// exception both return false with a message and leave note unchanged; the exception text
        /// is appended after a space.
        /// </summary>
        private static bool ReadNote(string fileName, ref string note, ref string errMsg)
        {
            if (!File.Exists(fileName))
            {
                errMsg = MessageFactory.GetString("Unable_Open_NoteFile");
                return false;
            }

            try
            {
                note = File.ReadAllText(fileName);
            }
            catch (Exception ex)
            {
                errMsg = MessageFactory.GetString("Unable_Read_NoteFile") + @" " + ex.Message;
                return false;
            }

            return true;
        }

        /// <summary>
        /// StreamWriter created from a path overwrites any existing file, and WriteLine appends a
        /// line break. A note "abc" is therefore read back by ReadNote as "abc" followed by a
        /// newline.
        /// </summary>
        private static bool WriteNote(string fileName, string note, ref string errMsg)
        {
            try
            {
                StreamWriter sw = new StreamWriter(fileName);
                sw.WriteLine(note);
                sw.Close();
            }
            catch (Exception ex)
            {
                errMsg = MessageFactory.GetString("Unable_Write_NoteFile") + @" " + ex.Message;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Collects image paths from every ".dl" file directly in the folder, in the order GetFiles
        /// returns them. One unreadable ".dl" file makes the result null, discarding names already
        /// gathered.
        /// </summary>
        private static List<string> GetFileToEncrypt(DirectoryInfo folderInfo, ref string errMsg)
        {
            List<string> fileNames = new List<string>();

            FileInfo[] fileInfos = folderInfo.GetFiles("*.dl");
            foreach (FileInfo fileInfo in fileInfos)
            {
                if (!ReadDLFile(fileInfo.FullName, ref fileNames, ref errMsg))
                {
                    return null;
                }
            }

            return fileNames;
        }

        /// <summary>
        /// Splits each line on commas and uses only lines with exactly four fields: field 0 is the
        /// front file and field 2 the back file, both resolved against the ".dl" file's folder. For
        /// example, "a.tif,x,b.tif,y" adds a.tif and b.tif, while a line with three or five fields
        /// is ignored. Names are appended to the caller's list.
        /// </summary>
        private static bool ReadDLFile(string fileName, ref List<string> fileNames, ref string errMsg)
        {
            try
            {
                string pathName = Directory.GetParent(fileName).FullName;
                string[] lines = File.ReadAllLines(fileName);
                lines = Ultils.ReplaceSingleQuote(lines);
                string frontFile = string.Empty;
                string backFile = string.Empty;
                foreach (string line in lines)
                {
                    string[] data = line.Split(new Char[] { ',' });
                    if (data.Length == 4)
                    {
                        frontFile = data[0];
                        backFile = data[2];
                        if (!String.IsNullOrEmpty(frontFile))
                        {
                            fileNames.Add(Path.Combine(pathName, frontFile));
                        }
                        if (!String.IsNullOrEmpty(backFile))
                        {
                            fileNames.Add(Path.Combine(pathName, backFile));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                errMsg = MessageFactory.GetString("Document_List_File_Open_Error") + ex.Message;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Rejects a null or empty passphrase before RC5Create is called. The passphrase length is
        /// passed in characters. A returned 0 means failure here and in every caller; any other
        /// value is the session handle.
        /// </summary>
        private static int CreateRC5Session(string pwd, ref string errMsg)
        {
            if (string.IsNullOrEmpty(pwd))
            {
                errMsg = MessageFactory.GetString("Illegal_Password");
                return 0;
            }

            int RC5 = RC5Create(pwd, pwd.Length);
            if (RC5 == 0)
            {
                errMsg = MessageFactory.GetString("Unable_Initialise_RC5");
                return 0;
            }

            return RC5;
        }

        /// <summary>
        /// Returns the native result unchanged; only 0 is treated as failure, and it also sets the
        /// message.
        /// </summary>
        private static int CreateRC5PasswordPattern(int hRC5, string pwdFile, ref string errMsg)
        {
            int iRetVal = RC5CreateTestPattern(hRC5, pwdFile);
            if (iRetVal == 0)
            {
                errMsg = MessageFactory.GetString("Create_Pass_Phrase_Failed");
            }
            return iRetVal;
        }

        /// <summary>
        /// A result of 0 means the passphrase does not match the stored pattern, and DecryptBatch
        /// then stops before touching any image.
        /// </summary>
        private static int VerifyRC5Password(int hRC5, string pwdFile, ref string errMsg)
        {
            int iRetVal = RC5VerifyTestPattern(hRC5, pwdFile);
            if (iRetVal == 0)
            {
                errMsg = MessageFactory.GetString("Incorrect_Password");
            }
            return iRetVal;
        }

        /// <summary>
        /// Releases the handle obtained from CreateRC5Session.
        /// </summary>
        private static void TerminateRC5Session(int hRC5)
        {
            RC5Destroy(hRC5);
        }
        #endregion
        #region ScanProfile Helpers
        /// <summary>
        /// Returns the first profile whose name matches exactly, case-sensitively. When none
        /// matches, List.Find returns the default value, which is null for a reference type.
        /// </summary>
        public static ScanProfile FindProfile(string profileName)
        {
            ScanProfile scanProfile = _scanProfiles.Find(delegate(ScanProfile item)
            {
                return item.ProfileName == profileName;
            });

            return scanProfile;
        }
        #endregion
        #region DataTable Helpers
        /// <summary>
        /// BATCH_ID_F also appears in the document table and DOCUMENT_ID_F in the page table; these
        /// shared columns are how rows link across tables, as no relations or keys are defined
        /// here. REFER_OBJECT_F holds the entity itself, so a bound row leads straight back to its
        /// Batch.
        /// </summary>
        public static DataTable CreateBatchTable()
        {
            DataTable batchTable = new DataTable(BATCH_TABLE_NAME);
            batchTable.Columns.Add(BATCH_ID_F, typeof(string));
            batchTable.Columns.Add(NAME_F, typeof(string));
            batchTable.Columns.Add(STATUS_F, typeof(int));
            batchTable.Columns.Add(SCAN_DATE_TIME_F, typeof(DateTime));
            batchTable.Columns.Add(NUM_OF_DOC_F, typeof(int));
            batchTable.Columns.Add(NUM_OF_PAGE_F, typeof(int));
            batchTable.Columns.Add(REFER_OBJECT_F, typeof(Batch));
            batchTable.Columns.Add(PROFILE_ID_F, typeof(string));
            batchTable.Columns.Add(DESTINATION_ID_F, typeof(string));
            batchTable.Columns.Add(DESTINATIONS_F, typeof(string));

            return batchTable;
        }

        public static DataTable CreateDocumentTable()
        {
            DataTable docTable = new DataTable(DOCUMENT_TABLE_NAME);
            docTable.Columns.Add(DOCUMENT_ID_F, typeof(string));
            docTable.Columns.Add(BATCH_ID_F, typeof(string));
            docTable.Columns.Add(NAME_F, typeof(string));
            docTable.Columns.Add(STATUS_F, typeof(int));
            docTable.Columns.Add(REFER_OBJECT_F, typeof(DbScanner.BusinessEntities.Document));

            return docTable;
        }

        public static DataTable CreatePageTable()
        {
            DataTable pageTable = new DataTable(PAGE_TABLE_NAME);
            pageTable.Columns.Add(PAGE_ID_F, typeof(string));
            pageTable.Columns.Add(DOCUMENT_ID_F, typeof(string));
            pageTable.Columns.Add(NAME_F, typeof(string));
            pageTable.Columns.Add(STATUS_F, typeof(int));
            // Typed as object, so this column accepts any value, whereas the other tables type it
            // to their entity.
            pageTable.Columns.Add(REFER_OBJECT_F, typeof(object));

            return pageTable;
        }

        public static DataTable CreateProfileTable()
        {
            DataTable profileTable = new DataTable(PROFILE_TABLE_NAME);
            profileTable.Columns.Add(PROFILE_ID_F, typeof(string));
            profileTable.Columns.Add(NAME_F, typeof(string));
            profileTable.Columns.Add(REFER_OBJECT_F, typeof(ScanProfile));

            return profileTable;
        }

        public static DataTable CreateDestinationTable()
        {
            DataTable destinationTable = new DataTable(DESTINATION_TABLE_NAME);
            destinationTable.Columns.Add(DESTINATION_ID_F, typeof(string));
            destinationTable.Columns.Add(NAME_F, typeof(string));
            // Here the reference column is a string rather than an entity type.
            destinationTable.Columns.Add(REFER_OBJECT_F, typeof(string));

            return destinationTable;
        }
        #endregion
    }
}
