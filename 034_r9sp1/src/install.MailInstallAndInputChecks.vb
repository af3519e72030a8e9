' Runs three parts of the install form: the component tree that enables the client install button,
' digit-only filtering for the port and fax prefix boxes, and the mail server install. The mail
' install reads a source folder from the current user's registry. It copies the mail files under
' main.serverlocation, rewrites dbmail.ini in place, and patches two other files with the admin
' address. It then records a completion flag in the same registry key. Shared state is the server
' location and the language chosen on other forms, and the ini must be copied before it is edited.
Imports System.IO
Imports System.Management
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Threading
Imports System.ServiceProcess

Partial Public Class install
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Re-evaluated on every check change: the client install button is enabled if any of the eight
    ''' listed nodes is checked. If a keyed node is missing, Nodes(key) returns Nothing and .Checked
    ''' throws, which is caught, so the button keeps its previous state.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        Try

            If (TreeView1.Nodes("DbLogin Admin Console").Checked _
                Or TreeView1.Nodes("DbArchive").Nodes("BLOB Type Manager").Checked _
                Or TreeView1.Nodes("DbArchive").Nodes("DbDeposit").Checked _
                Or TreeView1.Nodes("DbArchive").Nodes("DbScanner").Checked _
                Or TreeView1.Nodes("SolviFen").Checked _
                Or TreeView1.Nodes("DbMail").Checked _
                Or TreeView1.Nodes("DbCapture Interactive Client").Checked _
                Or TreeView1.Nodes("DbCapture Admin Client").Checked) Then
                clientconfiginstallbutton.Enabled = True
                Me.Update()
            Else
                clientconfiginstallbutton.Enabled = False
                Me.Update()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A click on the parent node copies its Checked state to its three children. Each assignment
    ''' has its own Try, so a missing child does not stop the others. Each assignment also raises
    ''' AfterCheck, which re-evaluates the install button.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        If TreeView1.Nodes("DbArchive") Is e.Node Then
            Try
                TreeView1.Nodes("DbArchive").Nodes("BLOB Type Manager").Checked = e.Node.Checked
            Catch ex As Exception
            End Try
            Try
                TreeView1.Nodes("DbArchive").Nodes("DbDeposit").Checked = e.Node.Checked
            Catch ex As Exception
            End Try
            Try
                TreeView1.Nodes("DbArchive").Nodes("DbScanner").Checked = e.Node.Checked
            Catch ex As Exception
            End Try
        End If
    End Sub

#Region "Install database comboboxes"
    ''' <summary>
    ''' Selecting an instance and typing one both re-run TESTSQLBUTTON, so the button state follows
    ''' either kind of input.
    ''' </summary>
    Private Sub sql_instance_name_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sql_instance_name.SelectedIndexChanged
        TESTSQLBUTTON()
    End Sub

    Private Sub sql_instance_name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sql_instance_name.TextChanged
        TESTSQLBUTTON()
    End Sub
    Private Sub poolaliascb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles poolaliascb.SelectedIndexChanged
    End Sub
#End Region
    ''' <summary>
    ''' INSTALLBUTTONEMAILSETTINGS runs before validation, so it runs even when the addresses fail.
    ''' Both addresses must contain "@": "admin@host" with "reply@host" proceeds, while "admin" goes
    ''' to the error branch.
    ''' </summary>
    Private Sub dbmailserverinstallbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbmailserverinstallbutton.Click
        INSTALLBUTTONEMAILSETTINGS()
        If mailserveradminaddress.Text.Contains("@") And mailserverreplyaddress.Text.Contains("@") Then
            ' The inputs are locked so the values written into the ini cannot change during the
            ' install. At the end, only the advanced and close buttons are re-enabled, and Next
            ' only when more components follow.
            dbmailserverinstallbutton.Enabled = False
            mailnextbutton.Enabled = False
            mailclosebutton.Enabled = False
            mailserver.Enabled = False
            mailserverport.Enabled = False
            mailserveradminaddress.Enabled = False
            deliverychoice.Enabled = False
            mailserverreplyaddress.Enabled = False
            If deliverychoice.Text = "MAPI" Then
                mapiname.Enabled = False
            End If
            ToolStripStatusLabel1.Text = installingmessage.Text
            Me.ToolStripToolStripProgressBar1.Value = 0
            Me.Update()
            ' Update() repaints the status text and progress bar before the sleep blocks the UI
            ' thread, so the user sees them during the pause.
            System.Threading.Thread.Sleep(2000)
            Dim regKey2 As Microsoft.Win32.RegistryKey
            regKey2 = Microsoft.Win32.Registry.CurrentUser
            ' CreateSubKey opens the key, or creates it if absent. The X3Install value it holds is
            ' the root folder that the mail files are copied from.
            Dim adminpane As Microsoft.Win32.RegistryKey = regKey2.CreateSubKey("Software\ElviRa\X3Integration")
            Dim x3install As String = adminpane.GetValue("X3Install")
            adminpane.Close()
            ' Overwrite is True, so a repeated install replaces files already present in the
            ' destination folder.
            My.Computer.FileSystem.CopyDirectory(x3install + "\DbMail Files\DbMail", main.serverlocation.Text + "\DbMail", True)
            Call PermissionsAllFilesInFolder(main.serverlocation.Text + "\DbMail")
            ToolStripStatusLabel1.Text = installingmessage.Text
            Me.ToolStripToolStripProgressBar1.Value = 30
            Me.Update()
            System.Threading.Thread.Sleep(2000)

            ' Each step reads the whole ini, replaces one exact default line and writes it back. A
            ' line that no longer matches its default is left unchanged. For example,
            ' "MailPort=25" with port 2525 entered becomes "MailPort=2525". The MAPI edits run
            ' only when MAPI delivery is chosen.
            Dim targetfile As String = main.serverlocation.Text + "\DbMail\dbmail.ini"
            If deliverychoice.Text = "MAPI" Then
                File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("Delivery=smtp", "Delivery=MAPI"))
                File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("Profile=", "Profile=" + mapiname.Text))
            End If
            File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("Administrator=administrator@tallerex.mail", "Administrator=" + mailserveradminaddress.Text))
            File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("DefaultReplyTo=administrator@tallerex.mail", "DefaultReplyTo=" + mailserverreplyaddress.Text))
            File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("DefaultFrom=administrator@tallerex.mail", "DefaultFrom=" + mailserverreplyaddress.Text))
            ' The log path is rebuilt under the install location. For example, a location of
            ' D:\Srv gives "LogFile=D:\Srv\DbMail\dbmail.log".
            File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("LogFile=c:\dbmail\dbmail.log", "LogFile=" + main.serverlocation.Text + "\DbMail\dbmail.log"))
            File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("MailHost=babel-fish", "MailHost=" + mailserver.Text))
            File.WriteAllText(targetfile, File.ReadAllText(targetfile).Replace("MailPort=25", "MailPort=" + mailserverport.Text))
            Me.ToolStripToolStripProgressBar1.Value = 50
            Me.Update()
            ' A copy of the edited ini is placed in the Windows folder. Any failure is ignored so
            ' the install continues.
            Dim envroot As String = Environment.GetEnvironmentVariable("SystemRoot")
            Try
                My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\DbMail\dbmail.ini", envroot + "\DbMail.ini", True)
            Catch ex As Exception
            End Try
            ' Both later files swap a placeholder address for the entered admin address. If either
            ' file is missing or unwritable, the exception is swallowed and the next step still
            ' runs.
            Try
                Dim targetfile2 As String = main.serverlocation.Text + "\DbArchive\V1_SETTINGS.def"
                File.WriteAllText(targetfile2, File.ReadAllText(targetfile2).Replace("admin@sage.local", mailserveradminaddress.Text))
            Catch ex As Exception
            End Try
            Try
                Dim targetfile3 As String = main.serverlocation.Text + "\logs\x3installation.log"
                File.WriteAllText(targetfile3, File.ReadAllText(targetfile3).Replace("admin@sage.local", mailserveradminaddress.Text))
            Catch ex As Exception
            End Try
            Me.ToolStripToolStripProgressBar1.Value = 80
            Me.Update()
            System.Threading.Thread.Sleep(1500)
            Try
                ' The mail key is moved from the templic staging folder into the bin folder. A
                ' missing key does not stop the install.
                My.Computer.FileSystem.CopyFile(main.serverlocation.Text + "\templic\DbMail.key", main.serverlocation.Text + "\DbMail\bin\dbmail.key", True)
            Catch ex As Exception
            End Try
            ' The staged files left in templic decide whether more components follow. If neither
            ' exists, a plain completion message is shown. If either exists, for example only
            ' dbcapture.key, the else branch enables Next.
            Dim dbfaxtest As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\templic\SolviFen.exe")
            Dim dbcapturetest As Boolean = My.Computer.FileSystem.FileExists(main.serverlocation.Text + "\templic\dbcapture.key")
            If dbfaxtest = False And dbcapturetest = False Then
                Dim installcompletemail As String
                ' The message is chosen by exact match on the language combo text, for the five
                ' languages listed.
                If language.languagecb.Text = "English" Then
                    installcompletemail = "Operation complete."
                ElseIf language.languagecb.Text = "Français" Then
                    installcompletemail = "Opération terminée."
                ElseIf language.languagecb.Text = "Deutsch" Then
                    installcompletemail = "Vorgang abzuschließen."
                ElseIf language.languagecb.Text = "Español" Then
                    installcompletemail = "Operación completada."
                ElseIf language.languagecb.Text = "Português" Then
                    installcompletemail = "Operação completa."
                End If
                ToolStripStatusLabel1.Text = installcompletemail
            Else
                Dim installcompletemail As String
                If language.languagecb.Text = "English" Then
                    installcompletemail = "Operation complete. Click Next > to continue"
                ElseIf language.languagecb.Text = "Français" Then
                    installcompletemail = "Opération terminée. Cliquez sur Suivant > pour continuer"
                ElseIf language.languagecb.Text = "Deutsch" Then
                    installcompletemail = "Vorgang abzuschließen. Klicken Sie auf Nächsten > um fortzufahren"
                ElseIf language.languagecb.Text = "Español" Then
                    installcompletemail = "Operación completada. Haga clic en Siguiente > para continuar"
                ElseIf language.languagecb.Text = "Português" Then
                    installcompletemail = "Operação completa. Clique em Próximo > para continuar"
                End If
                ToolStripStatusLabel1.Text = installcompletemail
                mailnextbutton.Enabled = True
                Me.Update()
            End If
            ' The flag is stored as the string "1" under the same key that supplied the source
            ' folder.
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.CurrentUser
            Dim success As Microsoft.Win32.RegistryKey = regKey.CreateSubKey("Software\ElviRa\X3Integration")
            success.SetValue("MailServerConfig", "1")
            success.Close()
            ' The advanced settings become reachable only after a successful install, and focus
            ' moves there.
            mailAdvanced.Focus()
            mailAdvanced.Enabled = True
            mailclosebutton.Enabled = True
            ToolStripToolStripProgressBar1.Value = 100
            Me.Update()
        Else
            ' Error path: nothing was disabled or copied, so the user can correct the addresses
            ' and click again. Focus is put on the admin address field.
            Dim mailcheckerror As String
            If language.languagecb.Text = "English" Then
                mailcheckerror = "ERROR: One or more email address values are invalid. Please try again."
                mailserveradminaddress.Focus()
                Me.Update()
            ElseIf language.languagecb.Text = "Français" Then
                mailcheckerror = "ERREUR: Une ou plusieurs valeurs email ne sont pas valides. S'il vous plaît essayez de nouveau."
                mailserveradminaddress.Focus()
                Me.Update()
            ElseIf language.languagecb.Text = "Deutsch" Then
                mailcheckerror = "ERROR: Ein oder mehrere E-Mail-Adresse Werte sind ungültig. Bitte versuchen Sie es erneut."
                mailserveradminaddress.Focus()
                Me.Update()
            ElseIf language.languagecb.Text = "Español" Then
                mailcheckerror = "ERROR: Los valores de una o más direcciones de correo electrónico no son válidos. Por favor, inténtelo de nuevo."
                mailserveradminaddress.Focus()
                Me.Update()
            ElseIf language.languagecb.Text = "Português" Then
                mailcheckerror = "ERRO: valores um ou mais endereços de e-mail são inválidos. Por favor, tente novamente."
                mailserveradminaddress.Focus()
                Me.Update()
            End If
            ' The localized message is shown with the critical icon.
            MsgBox(mailcheckerror + vbCr, vbCritical)
        End If
    End Sub
    ''' <summary>
    ''' Keystroke filter: a digit is found in the string and passes. Backspace and Chr(127) also
    ''' pass. Any other character, for example "a", gives IndexOf -1, so Handled is set and the key
    ''' is discarded.
    ''' </summary>
    Private Sub x3printserverport_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles x3printserverport.KeyPress
        Dim x3printserverportnumbers As String
        x3printserverportnumbers = "0123456789"
        If (x3printserverportnumbers).IndexOf(e.KeyChar) = -1 Then
            If e.KeyChar = ControlChars.Back Or e.KeyChar = Chr(127) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The web server port box uses the same digit filter as the print server port box.
    ''' </summary>
    Private Sub x3webserverport_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles x3webserverport.KeyPress
        Dim x3webserverportnumbers As String
        x3webserverportnumbers = "0123456789"
        If (x3webserverportnumbers).IndexOf(e.KeyChar) = -1 Then
            If e.KeyChar = ControlChars.Back Or e.KeyChar = Chr(127) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The fax prefix box accepts only digits and the two deletion keys, like the port boxes.
    ''' </summary>
    Private Sub faxprefixtb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles faxprefixtb.KeyPress
        Dim faxprefixtbnumbers As String
        faxprefixtbnumbers = "0123456789"
        If (faxprefixtbnumbers).IndexOf(e.KeyChar) = -1 Then
            If e.KeyChar = ControlChars.Back Or e.KeyChar = Chr(127) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

End Class
