Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System
Imports System.Web.Mail
Imports System.Management
Imports System.Data.OracleClient
Imports System.Xml
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Security.Permissions

Partial Public Class install
    Inherits System.Windows.Forms.Form

#Region "Setup Start"
    ''' <summary>
    ''' Runs when the form loads. Defaults are written first, then the captions are translated using
    ''' the language chosen on the language form. The authentication default is applied last because
    ''' it needs the entries that the translation branches add.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Set default OS Architecture
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        architec.Text = GetOSArchitecture()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'APP SERVER SETTINGS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Disable Fields when form loads and wait for user input ...
        serversettings_nextbutton.Enabled = False
        ' The print and web server boxes start disabled and stay that way for the whole of this
        ' handler, as does the next button above.
        x3printservername.Enabled = False
        ' The port box is disabled together with its server name box, and neither gets a default
        ' value here, so both keep whatever text they already held before this handler ran.
        x3printserverport.Enabled = False
        ' The web server name and port get the same start-up state as the print server pair above.
        ' A change to one pair's state usually belongs in the other pair as well.
        x3webservername.Enabled = False
        ' A port is held as TextBox text, so any numeric check on it has to happen where the value
        ' is read, not here.
        x3webserverport.Enabled = False

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Set default alias name
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        poolaliasname.Text = "WSDEMOPRM"

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Default to English - selected item...
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        langcbbox.SelectedIndex = 0

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Default to Asterisk value
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        poolaliaspass.PasswordChar = "*"

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' DATABASE SETTINGS 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Disable Fields when form loads and wait for user input ...
        dbtype.SelectedIndex = 0
        ' The default name is written before the box is disabled. A disabled text box still shows
        ' its text, so X3EDM_DB appears greyed out.
        databasename.Text = "X3EDM_DB"
        ' The instance, authentication, credential and database fields and the list button all
        ' start disabled, and nothing in this handler enables them again.
        sql_instance_name.Enabled = False
        ' The authentication combo is disabled before any language branch adds its entries. Adding
        ' items and setting SelectedIndex still work on a disabled ComboBox, so the later steps do
        ' not depend on it being enabled.
        sql_auth_type.Enabled = False
        ' User name and password are disabled along with the authentication type. At load, no SQL
        ' credential can be typed, whichever authentication entry ends up selected.
        sql_sql_user.Enabled = False
        ' The password box is disabled here and masked a few lines below. The order of the two
        ' does not matter: PasswordChar only changes how the text is drawn, and Text still holds
        ' the real characters.
        sql_sql_pass.Enabled = False
        databasename.Enabled = False
        ' dbtype and dbtypebutton are left out of this group, so in the database section they are
        ' the only controls this handler does not disable.
        dbcheckbutton.Enabled = False
        ' Set Password Filed to Asterisks - Do Clear Text passwords ever make sense ...
        sql_sql_pass.PasswordChar = "*"

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' SMTP SETTINGS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        mailserver.Text = Environment.MachineName
        ' Setting SelectedIndex to 0 needs at least one item in each combo when the form loads.
        ' Unlike faxprefixcb and sql_auth_type, neither of these combos is filled in this handler.
        mailsystemcb.SelectedIndex = 0
        ' deliverychoice starts on its first entry, whatever that item is. Reordering its items
        ' therefore changes the default delivery method.
        deliverychoice.SelectedIndex = 0
        ' The port is kept as text; 25 is the standard SMTP port.
        mailserverport.Text = "25"
        ' The admin and reply addresses start out equal. The reply tooltip describes the reply
        ' address as the default reply used when none is given, and as the default sender address.
        mailserveradminaddress.Text = "admin@mailhost.example"
        ' Each box holds its own Text, so editing one address later does not change the other,
        ' even though both start from the same literal.
        mailserverreplyaddress.Text = "admin@mailhost.example"

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' FAX SETTINGS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        faxserver.Text = Environment.MachineName
        ' The COM port is stored as plain text, exactly as written and in lower case. Nothing here
        ' checks that such a port exists.
        comport.Text = "nul"
        ' Both locals are declared without a value, so they hold Nothing until one of the five
        ' branches below assigns them.
        Dim languageyes As String
        ' languageno becomes the first item of faxprefixcb and languageyes the second.
        ' ComboBox.Items.Add rejects Nothing with ArgumentNullException, so one branch has to have
        ' assigned both strings before those calls.
        Dim languageno As String
        ' The language comes from languagecb on the language form, not from langcbbox on this
        ' form. It is matched by exact text, accents included. languageyes and languageno are only
        ' assigned inside these five branches, so the text must be one of these five strings.
        If language.languagecb.Text = "English" Then
            ' Yes and No are used only for the fax prefix choice in this handler. No other caption
            ' reads these two locals.
            languageyes = "Yes"
            languageno = "No"
        ElseIf language.languagecb.Text = "Français" Then
            ' With Français, the combo ends up holding Non then Oui, and SelectedIndex 0 shows
            ' Non.
            languageyes = "Oui"
            languageno = "Non"
        ElseIf language.languagecb.Text = "Deutsch" Then
            ' With Deutsch, Nein sits at index 0 and Ja at index 1.
            languageyes = "Ja"
            languageno = "Nein"
        ElseIf language.languagecb.Text = "Español" Then
            ' Español reuses the same No as English. Only the yes word differs, and it carries an
            ' accent, so it is Sí rather than Si.
            languageyes = "Sí"
            languageno = "No"
        ElseIf language.languagecb.Text = "Português" Then
            ' With Português, Não sits at index 0 and Sim at index 1, so the combo starts on Não.
            languageyes = "Sim"
            languageno = "Não"
        End If
        ' No is added before Yes, so index 0 means no prefix and index 1 means prefix.
        ' SelectedIndex = 0 below therefore defaults to No. Any code that reads this combo by
        ' index depends on that order.
        faxprefixcb.Items.Add(languageno)
        ' Yes is added second, after No, so it sits at index 1 whatever the language.
        faxprefixcb.Items.Add(languageyes)
        ' Moving SelectedIndex from its empty start of -1 to 0 raises SelectedIndexChanged. If a
        ' handler for that event exists, it runs here, during load.
        faxprefixcb.SelectedIndex = 0

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' PIA SETTINGS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ocrappsservertb.Text = Environment.MachineName
        ' Built from the server location on the main form, so that value has to be filled before
        ' this form loads. This is plain concatenation: a location of D:\EDM gives
        ' D:\EDM\OCRIMPORT.
        importfolder.Text = main.serverlocation.Text & "\OCRIMPORT"

        ' A second pass over the same five language strings. English only sets the progress
        ' message, the status text and the authentication entries. Every other caption and tooltip
        ' keeps the text it had before this handler; only the other four branches replace them.
        Select Case language.languagecb.Text
            ' The Case labels repeat the exact strings of the If chain above. A new language needs
            ' a matching arm in both places, or the yes and no words and the captions fall out of
            ' step.
            Case "English"
                ' The progress message is filled in now, so it already reads in the chosen
                ' language whenever the control is shown. Each of the five branches writes its own
                ' wording.
                installingmessage.Text = "Installing ... Please wait ..."
                ' This is the status strip's starting message. Each branch writes its own version,
                ' so after load with any of the five languages the strip no longer shows its
                ' earlier text.
                ToolStripStatusLabel1.Text = "Awaiting user input ..."
                ' The authentication list is filled inside each branch so its entries are in the
                ' chosen language. Every branch must add exactly two entries in this order,
                ' Windows first and SQL Server second, because the index set after the Select
                ' picks the second one.
                sql_auth_type.Items.Add("Windows Authentication")
                ' Windows goes first, at index 0, and SQL Server second, at index 1. The other
                ' four branches add their entries in the same order.
                sql_auth_type.Items.Add("SQL Server Authentication")
                ' This selection is replaced by the assignment after the Select, so it never lasts
                ' past this handler.
                sql_auth_type.SelectedIndex = 0
                ' Update repaints the areas invalidated by the text changes straight away, rather
                ' than waiting for the message loop.
                Me.Update()
            ' The French branch sets every caption that English leaves alone. It follows the same
            ' order as the German, Spanish and Portuguese branches: top-level setup entries and
            ' menus first, then one block for each settings section.
            Case "Français"
                installingmessage.Text = "Installation ... s'il vous plaît patienter ..."
                ToolStripStatusLabel1.Text = "En attente de l'entrée d'utilisateur ..."
                ' appsserversetup and clientsetup keep the same product prefix in every branch
                ' that sets them; only the trailing words change.
                appsserversetup.Text = "Sage ERP X3 Serveur d'application"
                clientsetup.Text = "Sage ERP X3 Client"
                ' The six menu items are renamed in place. Only their Text changes, so any click
                ' handlers attached to them are unaffected.
                FileToolStripMenuItem.Text = "Fischer"
                ExitToolStripMenuItem.Text = "Quitter"
                ViewToolStripMenuItem.Text = "Affichage"
                DocumentationToolStripMenuItem.Text = "Documentation"
                InstallationLogToolStripMenuItem.Text = "Journal d'Installation"
                HelpToolStripMenuItem.Text = "d'aide"
                AboutToolStripMenuItem.Text = "Sur"
                ' Each settings section starts with its container caption, here ServerSettings,
                ' then its information group and long instruction text, then its field labels, and
                ' last its install, next and close buttons.
                ServerSettings.Text = "Configuration"
                setupinfogb.Text = "l'information"
                ' The instruction names solution.xml and the Install button. It has to stay in
                ' line with the caption given to serversettings_installbutton a few lines below.
                setuppleasebrowse.Text = "S'il vous plaît consulter le solution.xml dans le Sage ERP X3 environnement. Une fois confirmé, assurent les détails du serveur sont corrects. Lorsque vous êtes satisfait, cliquez sur Installez pour lancer le processus d'installation."
                x3serverssetupgb.Text = "la Configuration"
                printservertb.Text = "Sage ERP X3 Serveur d'impression:"
                webservertb.Text = "Sage ERP X3 Serveur Web:"
                ' In every branch that sets them, the section buttons get install, next and close
                ' captions, and each next caption ends with the > sign.
                serversettings_installbutton.Text = "Installez"
                ' Giving the next button a caption does not enable it. It stays disabled from the
                ' start of this handler.
                serversettings_nextbutton.Text = "Suivant >"
                serversettings_closebutton.Text = "Fermer"
                ' Tooltips are set only in the non-English branches, so with English every tooltip
                ' stays as it was.
                ToolTip1.SetToolTip(pserverpbox, "Assurez-vous que c'est le nom DNS de Sage ERP X3 Serveur d'impression")
                ' SetToolTip replaces any text the ToolTip already holds for wserverpbox. A second
                ' call for the same control keeps only the latest string.
                ToolTip1.SetToolTip(wserverpbox, "Assurez-vous que c'est le nom DNS de Sage ERP X3 Serveur Web")
                ' The folder section follows the same pattern: container, information group and
                ' text, then the pool labels, then the three buttons.
                FolderSettings.Text = "Dossier"
                folderinfogb.Text = "l'information"
                folderinfo.Text = "S'il vous plaît remplir les champs ci-dessous avec des détails correspondant aux Sage ERP X3 Pré-requis console. Lorsque vous êtes satisfait, cliquez sur Installer pour appliquer la configuration."
                folderpcd.Text = "S'il vous plaît confirmer les détails"
                folderfoldertb.Text = "Dossier:"
                ' Setting folderaliasname does not touch poolaliasname, so the default alias
                ' written near the top is the same in every language.
                folderaliasname.Text = "Pool Alias Nom:"
                folderlang.Text = "Pool Alias Langue:"
                folderpooluser.Text = "Pool Alias Utilisateur:"
                ' Only this caption is translated. The pool password box keeps the asterisk mask
                ' set earlier in the handler.
                folderpoolpwd.Text = "Pool Alias Mot de Passe:"
                poolinstallbutton.Text = "Installez"
                poolnextbutton.Text = "Suivant >"
                poolclosebutton.Text = "Fermer"
                ' The database section repeats the pattern, with the authentication entries added
                ' partway through it rather than at the end of the branch.
                Database.Text = "Base de Données"
                dbinfogb.Text = "S'il vous plaît Choisir"
                dbdbtypetb.Text = "Type de base de données:"
                dbtypebutton.Text = "Sélect"
                sqlgb.Text = "Configuration de base de données"
                sqlservernametb.Text = "Type de base de données:"
                authtypetb.Text = "Type d'authentification:"
                sqlsqluntb.Text = "Base de Données Identifiant:"
                sqlsqlpwdtb.Text = "Mot de Passe de base de Données:"
                sqledmdbnametb.Text = "EDM Nom de base de Données:"
                ' dbcheckbutton gets a caption and a tooltip while still disabled from earlier.
                ' Neither call changes its Enabled state.
                dbcheckbutton.Text = "Liste"
                ToolTip1.SetToolTip(dbcheckbutton, "Cliquez ici pour trouver les instances SQL disponibles pour créer la base de données GED")
                ' The French entries are added in the same Windows-then-SQL Server order as
                ' English, so index 1 after the Select still lands on SQL Server.
                sql_auth_type.Items.Add("Authentification Windows")
                sql_auth_type.Items.Add("Authentification SQL Server")
                ' As in every branch, this index 0 is replaced by 1 after the Select.
                sql_auth_type.SelectedIndex = 0
                ' database_testconnection gets a caption here but is not among the fields disabled
                ' near the top, so this handler leaves its enabled state as it was.
                database_testconnection.Text = "Tester"
                database_installbutton.Text = "Installez"
                database_nextbutton.Text = "Suivant >"
                database_closebutton.Text = "Fermer"
                ' The mail section changes labels and tooltips only. The server, port and address
                ' values set near the top are not language-dependent.
                MailSettings.Text = "de la Messagerie"
                email_infogb.Text = "l'information"
                email_info_text.Text = "Veuillez remplir les champs ci-dessous avec les détails pertinents, puis cliquez sur Installer pour ajouter des fonctionnalités e-mail au système de GED."
                email_configgb.Text = "Configuration"
                ' These labels describe the server name, port, admin address, reply address and
                ' delivery method boxes, whose defaults were set before the Select.
                mailserveraddresstb.Text = "Configuration du serveur:"
                mailserverporttb.Text = "Port du serveur de messagerie:"
                mailserveradminemailtb.Text = "Administrateur Email:"
                mailserverreplyemailtb.Text = "Par défaut Répondre Email:"
                mailserverdeliverymethodtb.Text = "Mode de livraison:"
                ' mailAdvanced only gets a new caption. Nothing in this handler hides, shows or
                ' enables it.
                mailAdvanced.Text = "Avancés"
                dbmailserverinstallbutton.Text = "Installez"
                mailnextbutton.Text = "Suivant >"
                mailclosebutton.Text = "Fermer"
                ' Three tooltips go on mailserveributton, mailserveradminibutton and
                ' mailserverreplyibutton. Their text covers relaying on the mail server, who
                ' receives error mails, and the default reply and sender address.
                ToolTip1.SetToolTip(mailserveributton, "Assurer le relais est activé sur ce serveur avant d'utiliser le système")
                ToolTip1.SetToolTip(mailserveradminibutton, "L'administrateur informatique qui va recevoir des courriels concernant les questions / erreurs dans le système")
                ToolTip1.SetToolTip(mailserverreplyibutton, "Face à la réponse par défaut si aucun n'est fourni. Cela permettra également de définir la valeur par défaut de l'adresse")
                ' The fax section follows the same pattern as the mail section, ending with the
                ' install, next and close buttons.
                FaxSettings.Text = "de la Télécopie"
                fax_gb.Text = "l'information"
                fax_info.Text = "Veuillez remplir les champs ci-dessous avec les détails pertinents, puis cliquez sur Installer pour ajouter des fonctionnalités de télécopie pour le système de GED."
                fax_configgb.Text = "Configuration"
                faxserveraddresstb.Text = "Serveur de Fax Adresse:"
                faxservercomporttb.Text = "COM Port:"
                hostphonenumbertb.Text = "Host numéro de téléphone:"
                ' Only the prefix label changes here. The yes and no entries in faxprefixcb come
                ' from the earlier If chain, not from this Select.
                faxprefix.Text = "Préfixe:"
                dbfaxinstallbutton.Text = "Installez"
                dbfaxinstallnextbutton.Text = "Suivant >"
                dbfaxinstallclosebutton.Text = "Fermer"
                ' The PIA section has install and close buttons but no next caption in any branch.
                PIASettings.Text = "Paramètres PIA"
                pia_infogb.Text = "l'information"
                pia_infotext.Text = "Veuillez remplir les champs ci-dessous avec les détails pertinents, puis cliquez sur Installer pour ajouter Achat fonctionnalités de Invoice Automation pour le système de GED."
                pia_configgb.Text = "Configuration"
                x3appserverlabel.Text = "Sage ERP X3 Serveur d'application:"
                ' The label for the PDF import folder is translated, but the path itself was
                ' already built from main.serverlocation. It is the same in every language.
                pdfimporttb.Text = "PDF Annuaire d'importation:"
                pfreqtb.Text = "Vérifiez Fréquence:"
                ' seconds labels the unit for the polling frequency. No frequency value is set
                ' anywhere in this handler.
                seconds.Text = "secondes"
                ' The procexp tooltip tells the user to stop MSIEXEC in Task Manager before
                ' retrying the PIA install. The control's own behaviour is not set here.
                ToolTip1.SetToolTip(procexp, "Lancez le Gestionnaire des tâches de voir les processus et arrêter MSIEXEC pour permettre l'installation de réessayer PIA")
                ocrinstallbutton.Text = "Installez"
                ocrclosebutton.Text = "Fermer"
                ' The client section reuses the same group, button and tooltip pattern, with a
                ' check button in place of a next button.
                clientconfig_emailgb.Text = "Configuration"
                mailsystemtb.Text = "Système de messagerie:"
                x3appsaddresstextbox.Text = "Sage ERP X3 Serveur d'application:"
                clientcheckbutton.Text = "Vérifier"
                ' Only the caption of clientcb is set. Nothing in this handler changes its value.
                clientcb.Text = "Créer un raccourci bureau(s)"
                clientconfigclosebutton.Text = "Fermer"
                clientconfiginstallbutton.Text = "Installez"
                ' procexpclients gets the client-side version of the procexp tooltip, so each of
                ' the two controls explains stopping MSIEXEC for its own install.
                ToolTip1.SetToolTip(procexpclients, "Lancez le Gestionnaire des tâches de voir les processus et arrêter MSIEXEC pour permettre de relancer l'installation du client(s)")
                ' Each branch ends with its own Update call, so the repaint comes after all
                ' captions for that language are set.
                Me.Update()
            ' The German branch sets the same controls in the same order as the French one. A
            ' control added to one non-English branch should be added to the other three as well.
            Case "Deutsch"
                installingmessage.Text = "Installieren ... bitte warten ..."
                ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."
                appsserversetup.Text = "Sage ERP X3 Anwendungsserver"
                clientsetup.Text = "Sage ERP X3 Klient"
                FileToolStripMenuItem.Text = "Feile"
                ' Exit, View, Help and the other menu items are renamed in the same order in all
                ' four non-English branches, which makes the branches easy to compare side by
                ' side.
                ExitToolStripMenuItem.Text = "Schließen"
                ViewToolStripMenuItem.Text = "Sehen"
                DocumentationToolStripMenuItem.Text = "Dokumentation"
                InstallationLogToolStripMenuItem.Text = "Installation Melden"
                HelpToolStripMenuItem.Text = "Hilfe"
                AboutToolStripMenuItem.Text = "über"
                ServerSettings.Text = "Einrichten"
                setupinfogb.Text = "Informationen"
                setuppleasebrowse.Text = "Bitte suchen Sie die solution.xml in der Sage ERP X3 Umgebung. Nach der Bestätigung, sicherzustellen, dass die Server-Daten korrekt sind. Wenn Sie damit zufrieden, klicken Sie auf Installieren, um die Setup-Prozess zu beginnen."
                x3serverssetupgb.Text = "Konfiguration"
                printservertb.Text = "Sage ERP X3 Drucken Server:"
                webservertb.Text = "Sage ERP X3 Web Server:"
                serversettings_installbutton.Text = "Installieren"
                serversettings_nextbutton.Text = "Nächsten >"
                serversettings_closebutton.Text = "Schließen"
                ToolTip1.SetToolTip(pserverpbox, "Stellen Sie sicher, dies ist der DNS-Name von Sage ERP X3 Drucken Server")
                ToolTip1.SetToolTip(wserverpbox, "Stellen Sie sicher, dies ist der DNS-Name von Sage ERP X3 Web Server")
                FolderSettings.Text = "Ordner"
                folderinfogb.Text = "Informationen"
                folderinfo.Text = "Bitte füllen Sie die Felder mit Details passend zu den Sage ERP X3 Console Voraussetzungen vor. Wenn Sie damit zufrieden, klicken Sie auf Installieren, um die Konfiguration anzuwenden."
                folderpcd.Text = "Bitte bestätigen Sie Details"
                folderfoldertb.Text = "Ordner:"
                folderaliasname.Text = "Pool Alias Name:"
                folderlang.Text = "Pool Alias Sprache:"
                folderpooluser.Text = "Pool Alias Benutzer:"
                folderpoolpwd.Text = "Pool Alias Passwort:"
                poolinstallbutton.Text = "Installieren"
                poolnextbutton.Text = "Nächsten >"
                poolclosebutton.Text = "Schließen"
                Database.Text = "Datenbank"
                dbinfogb.Text = "Bitte wählen"
                dbdbtypetb.Text = "Datenbanktyp:"
                dbtypebutton.Text = "wählen"
                sqlgb.Text = "Datenbank-Setup"
                sqlservernametb.Text = "Datenbank Instanzname:"
                authtypetb.Text = "Authentifizierungstyp:"
                sqlsqluntb.Text = "Datenbank Benutzername:"
                sqlsqlpwdtb.Text = "Datenbank Passwort:"
                sqledmdbnametb.Text = "EDM Datenbank-Name:"
                dbcheckbutton.Text = "Liste"
                ToolTip1.SetToolTip(dbcheckbutton, "Klicken Sie hier, um zu testen, die Verbindungsdaten eingegeben")
                ' With Deutsch, Windows-Authentifizierung sits at index 0 and SQL
                ' Server-Authentifizierung at index 1, and index 1 is the one left selected once
                ' the handler ends.
                sql_auth_type.Items.Add("Windows-Authentifizierung")
                sql_auth_type.Items.Add("SQL Server-Authentifizierung")
                ' As in the other branches, this 0 is only temporary. It still raises
                ' SelectedIndexChanged once, and the later move to 1 raises it again.
                sql_auth_type.SelectedIndex = 0
                database_testconnection.Text = "Versuch"
                database_installbutton.Text = "Installieren"
                database_nextbutton.Text = "Nächsten >"
                database_closebutton.Text = "Schließen"
                MailSettings.Text = "E-Mail"
                email_infogb.Text = "Informationen"
                email_info_text.Text = "Bitte füllen Sie die Felder mit den entsprechenden Details, und klicken Sie auf Installieren, um E-Mail-Funktionalität, um das EDM-System hinzuzufügen."
                email_configgb.Text = "Konfiguration"
                mailserveraddresstb.Text = "Mail-Server-Adresse:"
                mailserverporttb.Text = "Mail-Server-Port:"
                mailserveradminemailtb.Text = "Administrator E-Mail:"
                mailserverreplyemailtb.Text = "Defaulty Antwortadresse:"
                mailserverdeliverymethodtb.Text = "Anlieferung Methode:"
                ' As in French, the advanced mail control only gets its caption here.
                mailAdvanced.Text = "Fortgeschritten"
                dbmailserverinstallbutton.Text = "Installieren"
                mailnextbutton.Text = "Nächsten >"
                mailclosebutton.Text = "Schließen"
                ToolTip1.SetToolTip(mailserveributton, "Stellen Sie sicher, Weiterleitung ist auf diesem Server, bevor Sie das System aktiviert")
                ToolTip1.SetToolTip(mailserveradminibutton, "Der IT-Administrator, der E-Mails in Bezug auf Fragen / Fehler im System erhalten")
                ToolTip1.SetToolTip(mailserverreplyibutton, "Die Standard-Antwort anzusprechen, wenn nicht übergeben werden. Dadurch wird auch die Standardeinstellung von der Adresse")
                FaxSettings.Text = "Faxen"
                fax_gb.Text = "Informationen"
                fax_info.Text = "Bitte füllen Sie die Felder mit den entsprechenden Details, und klicken Sie auf Installieren, um Fax-Funktionalität, um das EDM-System hinzuzufügen."
                fax_configgb.Text = "Konfiguration"
                faxserveraddresstb.Text = "Fax-Server-Adresse:"
                faxservercomporttb.Text = "COM-Port:"
                hostphonenumbertb.Text = "Wirts-Telefonnummer:"
                ' The prefix label is translated, while the Nein and Ja entries already in
                ' faxprefixcb come from the earlier If chain.
                faxprefix.Text = "Präfix:"
                dbfaxinstallbutton.Text = "Installieren"
                dbfaxinstallnextbutton.Text = "Nächsten >"
                dbfaxinstallclosebutton.Text = "Schließen"
                PIASettings.Text = "PIA"
                pia_infogb.Text = "Informationen"
                pia_infotext.Text = "Bitte füllen Sie die Felder mit den entsprechenden Details und klicken Sie auf Installieren, um hinzuzufügen Einkaufsrechnung AutoPlease füllen Sie die Felder mit den entsprechenden Details und klicken Sie auf Installieren, um Kauf Invoice Automation Funktionalität dem EDM system.mation Funktionalität für das EDM-System hinzuzufügen."
                pia_configgb.Text = "Konfiguration"
                x3appserverlabel.Text = "Sage ERP X3 Anwendungsserver:"
                pdfimporttb.Text = "PDF-Import-Ordner:"
                pfreqtb.Text = "Abfragefrequenz:"
                ' The German unit label ends in sekunden. Like the other branches, it is not tied
                ' to any value set in this handler.
                seconds.Text = "sekunden"
                ToolTip1.SetToolTip(procexp, "Starten Sie den Task-Manager, Prozesse zu sehen und zu stoppen, um MSIEXEC Wiederholen des PIA-Installation")
                ocrinstallbutton.Text = "Installieren"
                ocrclosebutton.Text = "Schließen"
                clientconfig_emailgb.Text = "Konfiguration"
                mailsystemtb.Text = "E-Mail Architektur:"
                x3appsaddresstextbox.Text = "Sage ERP X3 Anwendungsserver:"
                clientcheckbutton.Text = "überprüfen"
                clientcb.Text = "Desktop-Verknüpfung erstellen(s)"
                clientconfigclosebutton.Text = "Schließen"
                clientconfiginstallbutton.Text = "Installieren"
                ToolTip1.SetToolTip(procexpclients, "Starten Sie den Task-Manager, Prozesse zu sehen und zu stoppen MSIEXEC damit erneut versucht die Client-Installation (en)")
                Me.Update()
            ' The Spanish branch uses the same control list again, so its captions can be checked
            ' line by line against the French and German branches.
            Case "Español"
                installingmessage.Text = "Instalando ... por favor espere ..."
                ToolStripStatusLabel1.Text = "Esperando la entrada del usuario ..."
                appsserversetup.Text = "Sage ERP X3 Servidor de Aplicaciones"
                clientsetup.Text = "Sage ERP X3 Cliente"
                FileToolStripMenuItem.Text = "Fischer"
                ExitToolStripMenuItem.Text = "Salir"
                ViewToolStripMenuItem.Text = "Ver"
                DocumentationToolStripMenuItem.Text = "Documentación"
                InstallationLogToolStripMenuItem.Text = "Registro de instalación"
                HelpToolStripMenuItem.Text = "Ayuda"
                AboutToolStripMenuItem.Text = "Sobre"
                ServerSettings.Text = "Programa de instalación"
                setupinfogb.Text = "Información"
                setuppleasebrowse.Text = "Por favor, vaya a la solution.xml en el Sage ERP X3 ambiente. Una vez confirmada, asegúrese de que los datos del servidor son correctos. Una vez satisfecho, haga clic en Instalar para comenzar el proceso de instalación."
                x3serverssetupgb.Text = "Configuración"
                printservertb.Text = "Sage ERP X3 Servidor de Impresión:"
                webservertb.Text = "Sage ERP X3 Servidor Web:"
                serversettings_installbutton.Text = "Instalar"
                serversettings_nextbutton.Text = "Siguiente >"
                serversettings_closebutton.Text = "Cerrar"
                ToolTip1.SetToolTip(pserverpbox, "Asegúrese de que este es el nombre DNS de Sage ERP X3 servidor de impresión")
                ToolTip1.SetToolTip(wserverpbox, "Asegúrese de que este es el nombre DNS de Sage ERP X3 servidor web")
                FolderSettings.Text = "Carpeta"
                folderinfogb.Text = "Información"
                folderinfo.Text = "Por favor, rellene los siguientes campos con los detalles que coinciden con los de Sage ERP X3 consola de pre requisitos. Una vez satisfecho, haga clic en Instalar para aplicar la configuración."
                folderpcd.Text = "Por favor confirmar los detalles"
                folderfoldertb.Text = "Carpeta:"
                folderaliasname.Text = "Pool Alias Nombre:"
                folderlang.Text = "Pool Alias Idioma:"
                folderpooluser.Text = "Pool Alias Usuario:"
                folderpoolpwd.Text = "Pool Alias Contraseña:"
                poolinstallbutton.Text = "Instalar"
                poolnextbutton.Text = "Siguiente >"
                poolclosebutton.Text = "Cerrar"
                Database.Text = "Base de datos"
                dbinfogb.Text = "Información"
                dbdbtypetb.Text = "Tipo de base de datos:"
                ' dbtypebutton is one of the few database controls left enabled at load, and here
                ' it gets its Spanish caption.
                dbtypebutton.Text = "Seleccionar"
                sqlgb.Text = "Configuración de base de datos"
                sqlservernametb.Text = "Nombre de la base:"
                authtypetb.Text = "Tipo de Autenticación:"
                sqlsqluntb.Text = "Usuario de base de datos:"
                sqlsqlpwdtb.Text = "Contraseña de base de datos:"
                sqledmdbnametb.Text = "EDM nombre de base de datos:"
                dbcheckbutton.Text = "Lista"
                ToolTip1.SetToolTip(dbcheckbutton, "Haga clic aquí para encontrar instancias disponibles de SQL para crear la base de datos EDM")
                ' With Español, Autenticación de Windows is added at index 0 and Autenticación de
                ' SQL Server at index 1.
                sql_auth_type.Items.Add("Autenticación de Windows")
                sql_auth_type.Items.Add("Autenticación de SQL Server")
                sql_auth_type.SelectedIndex = 0
                database_testconnection.Text = "Prueba"
                database_installbutton.Text = "Instalar"
                database_nextbutton.Text = "Siguiente >"
                database_closebutton.Text = "Cerrar"
                ' The Spanish mail block repeats the caption, label, button and tooltip order used
                ' in the other branches.
                MailSettings.Text = "Correo"
                email_infogb.Text = "Información"
                email_info_text.Text = "Por favor, rellene los siguientes campos con la información correspondiente, a continuación, haga clic en Instalar para agregar la funcionalidad de correo electrónico para el sistema EDM."
                email_configgb.Text = "Configuración"
                mailserveraddresstb.Text = "Mail Server Dirección:"
                mailserverporttb.Text = "Puerto del servidor de Correo:"
                mailserveradminemailtb.Text = "Administrador de Correo:"
                mailserverreplyemailtb.Text = "Predeterminado Respuesta Email:"
                mailserverdeliverymethodtb.Text = "Forma de entrega:"
                mailAdvanced.Text = "Avanzado"
                dbmailserverinstallbutton.Text = "Instalar"
                mailnextbutton.Text = "Próximo >"
                mailclosebutton.Text = "Cerrar"
                ToolTip1.SetToolTip(mailserveributton, "Asegúrese de retransmisión está habilitado en este servidor antes de utilizar el sistema")
                ToolTip1.SetToolTip(mailserveradminibutton, "El administrador de TI que recibirán correos electrónicos sobre temas / errores en el sistema")
                ToolTip1.SetToolTip(mailserverreplyibutton, "La respuesta de la dirección predeterminada si no se suministran. Esto también establecer el valor predeterminado de la dirección")
                FaxSettings.Text = "Envíe por fax"
                fax_gb.Text = "Información"
                fax_info.Text = "Por favor, rellene los siguientes campos con la información correspondiente, a continuación, haga clic en Instalar para agregar la funcionalidad de fax en el sistema EDM."
                fax_configgb.Text = "Configuración"
                faxserveraddresstb.Text = "Envíe por fax Dirección de servidor:"
                faxservercomporttb.Text = "Puerto COM:"
                hostphonenumbertb.Text = "Host Número de teléfono:"
                ' Prefijo: keeps the trailing colon used by the other field labels in this branch.
                faxprefix.Text = "Prefijo:"
                dbfaxinstallbutton.Text = "Instalar"
                dbfaxinstallnextbutton.Text = "Siguiente >"
                dbfaxinstallclosebutton.Text = "Cerrar"
                PIASettings.Text = "PIA"
                pia_infogb.Text = "Información"
                pia_infotext.Text = "Por favor, rellene los siguientes campos con la información correspondiente, a continuación, haga clic en Instalar para agregar la funcionalidad de automatización de facturas de compra al sistema de EDM."
                pia_configgb.Text = "Configuración"
                x3appserverlabel.Text = "Sage ERP X3 Servidor de Aplicaciones:"
                pdfimporttb.Text = "PDF Importar carpeta:"
                pfreqtb.Text = "Polling Frecuencia:"
                ' The Spanish unit label is the singular word segundo.
                seconds.Text = "segundo"
                ToolTip1.SetToolTip(procexp, "Iniciar administrador de tareas para ver los procesos y detener MSIEXEC para permitir volver a intentar la instalación de PIA")
                ocrinstallbutton.Text = "Instalar"
                ocrclosebutton.Text = "Cerrar"
                clientconfig_emailgb.Text = "Configuración"
                mailsystemtb.Text = "Sistema de Correo:"
                x3appsaddresstextbox.Text = "Sage ERP X3 Servidor de Aplicaciones:"
                ' The Spanish branch gives this button the same caption as
                ' database_testconnection, so the two differ only by the section they sit in.
                clientcheckbutton.Text = "Prueba"
                clientcb.Text = "Crear acceso directo del escritorio(s)"
                clientconfigclosebutton.Text = "Cerrar"
                clientconfiginstallbutton.Text = "Instalar"
                ToolTip1.SetToolTip(procexpclients, "Iniciar administrador de tareas para ver los procesos y detener MSIEXEC para permitir volver a intentar la instalación del cliente(s)")
                Me.Update()
            ' The Portuguese branch is the last arm of the Select. After it, control falls through
            ' to the shared authentication default below.
            Case "Português"
                installingmessage.Text = "Instalando ... Por favor, aguarde ..."
                ToolStripStatusLabel1.Text = "Esperando la entrada del usuario ..."
                appsserversetup.Text = "Sage ERP X3 Servidor de Aplicativos"
                clientsetup.Text = "Sage ERP X3 Cliente"
                ' The menu captions are set in the same order as in the other branches.
                FileToolStripMenuItem.Text = "Lima"
                ExitToolStripMenuItem.Text = "Sair"
                ViewToolStripMenuItem.Text = "Ver o"
                DocumentationToolStripMenuItem.Text = "Documentação"
                InstallationLogToolStripMenuItem.Text = "Instalação Log"
                HelpToolStripMenuItem.Text = "Ajudar"
                AboutToolStripMenuItem.Text = "Sobre"
                ServerSettings.Text = "Iniciar Negócio"
                setupinfogb.Text = "Informações"
                setuppleasebrowse.Text = "Por favor, procure a solution.xml no Sage ERP X3 ambiente. Uma vez confirmada, assegurar os detalhes do servidor estão corretas. Quando estiver satisfeito, clique em Instalar para iniciar o processo de instalação."
                x3serverssetupgb.Text = "Configuração"
                printservertb.Text = "Sage ERP X3 Servidor de Impressão:"
                webservertb.Text = "Sage ERP X3 Servidor Web:"
                serversettings_installbutton.Text = "Instalar"
                serversettings_nextbutton.Text = "Siguiente >"
                serversettings_closebutton.Text = "Fechar"
                ToolTip1.SetToolTip(pserverpbox, "Garantir este é o nome DNS do Sage ERP X3 Servidor de Impressão")
                ToolTip1.SetToolTip(wserverpbox, "Garantir este é o nome DNS do Sage ERP X3 Servidor Web")
                ' Folder captions follow, with the pool labels grouped just after folderfoldertb.
                FolderSettings.Text = "Dobrador"
                folderinfogb.Text = "Informações"
                folderinfo.Text = "Por favor, preencha os campos abaixo com detalhes que correspondem aos Sage ERP X3 Console pré-requisitos. Quando estiver satisfeito, clique em Instalar para aplicar a configuração."
                folderpcd.Text = "Por favor confirmar os detalhes"
                folderfoldertb.Text = "Dobrador:"
                folderaliasname.Text = "Pool de Alias Nome:"
                folderlang.Text = "Pool de Alias Idioma:"
                ' ChrW(&H200B) is a zero-width space. No visible gap shows between Alias and
                ' Usuário, but the label may break the line at that point.
                folderpooluser.Text = "Pool de Alias" & ChrW(&H200B) & "Usuário:"
                ' The neighbouring pool labels use ordinary spaces, so only the user label carries
                ' the zero-width break point.
                folderpoolpwd.Text = "Pool de Alias Senha:"
                poolinstallbutton.Text = "Instalar"
                poolnextbutton.Text = "Siguiente >"
                poolclosebutton.Text = "Fechar"
                ' The database block again ends its label run with dbcheckbutton and its tooltip
                ' before adding the authentication entries.
                Database.Text = "Banco de Dados"
                dbinfogb.Text = "Por favor selecione"
                dbdbtypetb.Text = "Tipo de banco de dados:"
                dbtypebutton.Text = "Selecionar"
                sqlgb.Text = "Configuração de banco de dados"
                sqlservernametb.Text = "Nome da de banco de dados:"
                authtypetb.Text = "Tipo de autenticação:"
                sqlsqluntb.Text = "Banco de dados do usuário:"
                sqlsqlpwdtb.Text = "Banco de dados de senha:"
                sqledmdbnametb.Text = "EDM Nome do Banco de Dados:"
                dbcheckbutton.Text = "Lista"
                ToolTip1.SetToolTip(dbcheckbutton, "Clique aqui para saber as instâncias do SQL disponíveis para criar o banco de dados EDM")
                ' With Português, Autenticação do Windows is added at index 0 and Autenticação do
                ' SQL Server at index 1, so the default chosen after the Select is the SQL Server
                ' entry.
                sql_auth_type.Items.Add("Autenticação do Windows")
                sql_auth_type.Items.Add("Autenticação do SQL Server")
                sql_auth_type.SelectedIndex = 0
                database_testconnection.Text = "Teste"
                database_installbutton.Text = "Instalar"
                database_nextbutton.Text = "Siguiente >"
                database_closebutton.Text = "Fechar"
                ' The mail block sets three tooltips, the same count as in the French, German and
                ' Spanish branches.
                MailSettings.Text = "Correio"
                email_infogb.Text = "Informações"
                email_info_text.Text = "Por favor, preencha os campos abaixo com os detalhes relevantes, em seguida, clique em Instalar para adicionar a funcionalidade de e-mail para o sistema EDM."
                email_configgb.Text = "Configuração"
                mailserveraddresstb.Text = "Servidor de Correio Endereço:"
                mailserverporttb.Text = "Servidor de Correio Porto:"
                mailserveradminemailtb.Text = "Administrador Email:"
                mailserverreplyemailtb.Text = "Responder e-mail predefinição:"
                mailserverdeliverymethodtb.Text = "Método de entrega:"
                mailAdvanced.Text = "Avançado"
                dbmailserverinstallbutton.Text = "Instalar"
                mailnextbutton.Text = "Siguiente >"
                mailclosebutton.Text = "Fechar"
                ToolTip1.SetToolTip(mailserveributton, "Certifique-se de afinação está habilitado no servidor antes de usar o sistema")
                ToolTip1.SetToolTip(mailserveradminibutton, "O administrador de TI que irão receber e-mails sobre problemas / erros no sistema")
                ToolTip1.SetToolTip(mailserverreplyibutton, "A resposta padrão abordar se nenhum for fornecido. Isso também irá definir o padrão a partir do endereço")
                ' The fax block captions the section, its groups, four field labels and three
                ' buttons, as in the other branches.
                FaxSettings.Text = "Configurações de fax"
                fax_gb.Text = "Informações"
                fax_info.Text = "Por favor, preencha os campos abaixo com os detalhes relevantes, em seguida, clique em Instalar para adicionar a funcionalidade de fax para o sistema EDM."
                fax_configgb.Text = "Configuração"
                faxserveraddresstb.Text = "Servidor de Fax Endereço:"
                faxservercomporttb.Text = "Porta COM:"
                hostphonenumbertb.Text = "Número de telefone Anfitrião:"
                faxprefix.Text = "Prefixo"
                dbfaxinstallbutton.Text = "Instalar"
                dbfaxinstallnextbutton.Text = "Próximo >"
                dbfaxinstallclosebutton.Text = "Fechar"
                ' The PIA block ends with the procexp tooltip and the install and close captions.
                PIASettings.Text = "PIA"
                pia_infogb.Text = "Informações"
                pia_infotext.Text = "Por favor, preencha os campos abaixo com os detalhes relevantes, em seguida, clique em Instalar para adicionar a funcionalidade de automação de fatura de compra para o sistema EDM."
                pia_configgb.Text = "Configuração"
                x3appserverlabel.Text = "Sage ERP X3 Servidor de Aplicativos:"
                pdfimporttb.Text = "PDF pasta de importação:"
                pfreqtb.Text = "Sondagem Freqüência:"
                seconds.Text = "segundos"
                ToolTip1.SetToolTip(procexp, "Inicie o gerenciador de tarefas para ver os processos e parar MSIEXEC para permitir repetir a instalação PIA")
                ocrinstallbutton.Text = "Instalar"
                ocrclosebutton.Text = "Fechar"
                clientconfig_emailgb.Text = "Informações"
                mailsystemtb.Text = "Sistema correio:"
                x3appsaddresstextbox.Text = "Sage ERP X3 Servidor de Aplicativos:"
                ' clientcheckbutton is captioned here, and like the other client controls its
                ' enabled state is not changed in this handler.
                clientcheckbutton.Text = "Verificar"
                clientcb.Text = "Cerate desktop atalhos(s)"
                clientconfigclosebutton.Text = "Fechar"
                clientconfiginstallbutton.Text = "Instalar"
                ' This is the last caption set in the Portuguese branch. The repaint that follows
                ' covers all of the branch's changes together.
                ToolTip1.SetToolTip(procexpclients, "Inicie o gerenciador de tarefas para ver os processos e parar MSIEXEC para permitir tentar novamente a instalação do cliente(s)")
                Me.Update()
        End Select
        ' Runs after all the language branches and replaces the SelectedIndex = 0 that each branch
        ' sets, so SQL Server Authentication (the second entry) is the default, not Windows
        ' Authentication. Index 1 only exists after one of the five branches has added its two
        ' entries. With any other language text the list is empty and this assignment throws
        ' ArgumentOutOfRangeException.
        sql_auth_type.SelectedIndex = 1
    End Sub
#End Region

End Class
