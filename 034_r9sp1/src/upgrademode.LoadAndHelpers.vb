' Sets up the upgrade form's starting state and relabels its controls in the language chosen on
' the language form. It also supplies small helpers for quoting strings, clearing file attributes
' in a folder and ending processes by name. On load both group boxes start disabled, so other code
' must enable them before the user can edit their contents. The helpers keep no state of their own
' and can be called in any order.
Imports System.ServiceProcess
Imports System.IO
Imports System.Security.AccessControl
Imports SkinSoft.VisualStyler
Imports Microsoft.Win32
Imports System.Management 'for the service cmdlines
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Math
Imports System.Net.Mail
Imports Microsoft.SqlServer.Management.Smo

Partial Public Class upgrademode
    Inherits System.Windows.Forms.Form

    Private Sub upgrademode_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Both group boxes stay locked until something outside this handler enables them.
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        ' Masks the pool alias password as it is typed.
        poolaliaspass.PasswordChar = "*"c

        ' Matches the exact text of the language combo box. English, or any text not listed below,
        ' keeps the designer's labels.
        If language.languagecb.Text = "English" Then
            'no sentences have been changed in here
            Me.Update()
        ElseIf language.languagecb.Text = "Français" Then
            folderpcd.Text = "S'il vous plaît confirmer les détails"
            folderfoldertb.Text = "Dossier:"
            folderaliasname.Text = "Pool Alias Nom:"
            folderlang.Text = "Pool Alias Langue:"
            folderpooluser.Text = "Pool Alias Utilisateur:"
            folderpoolpwd.Text = "Pool Alias Mot de Passe:"
            GroupBox2.Text = "Confirmer le nouveau Lieu de licence des fichiers"
            Label9.Text = "Installation actuelle"
            Label10.Text = "Nouvelles licences"
            backbutton.Text = "< Retour"
            upgradenextbutton.Text = "Suivant >"
            closebutton.Text = "Fermer"
            ToolStripStatusLabel1.Text = "En attente de l'entrée d'utilisateur ..."
            ' Update repaints the form at once, so the new labels show before loading finishes.
            Me.Update()
        ElseIf language.languagecb.Text = "Deutsch" Then
            folderpcd.Text = "Bitte bestätigen Sie Details"
            folderfoldertb.Text = "Ordner:"
            folderaliasname.Text = "Pool Alias Name:"
            folderlang.Text = "Pool Alias Sprache:"
            folderpooluser.Text = "Pool Alias Benutzer:"
            folderpoolpwd.Text = "Pool Alias Passwort:"
            GroupBox2.Text = "Confirm neue Lizenzdateien location"
            Label9.Text = "Aktuelle Installations"
            Label10.Text = "Neue Lizenzen"
            backbutton.Text = "< Zurück"
            upgradenextbutton.Text = "Nächsten >"
            closebutton.Text = "Schließen"
            ToolStripStatusLabel1.Text = "Warten auf Benutzereingaben ..."
            Me.Update()
        ElseIf language.languagecb.Text = "Español" Then
            folderpcd.Text = "Por favor confirmar los detalles"
            folderfoldertb.Text = "Carpeta:"
            folderaliasname.Text = "Pool Alias Nombre:"
            folderlang.Text = "Pool Alias Idioma:"
            folderpooluser.Text = "Pool Alias Usuario:"
            folderpoolpwd.Text = "Pool Alias Contraseña:"
            GroupBox2.Text = "Confirmar archivos de licencia nueva ubicación"
            Label9.Text = "La instalación actual"
            Label10.Text = "Nuevas licencias"
            backbutton.Text = "< Atrás"
            upgradenextbutton.Text = "Siguiente >"
            closebutton.Text = "Cerrar"
            ToolStripStatusLabel1.Text = "Esperando la entrada del usuario ..."
            Me.Update()
        ElseIf language.languagecb.Text = "Português" Then
            folderpcd.Text = "Por favor confirmar os detalhes"
            folderfoldertb.Text = "Dobrador:"
            folderaliasname.Text = "Pool de Alias Nome:"
            folderlang.Text = "Pool de Alias Idioma:"
            ' The zero-width space U+200B gives the label a point where it can wrap without
            ' showing a space between "Alias" and "Usuário".
            folderpooluser.Text = "Pool de Alias" & ChrW(&H200B) & "Usuário:"
            folderpoolpwd.Text = "Pool de Alias Senha:"
            GroupBox2.Text = "Confirmar nova licença de localização de arquivos"
            Label9.Text = "A instalação atual"
            Label10.Text = "Novas licenças"
            backbutton.Text = "< Voltar"
            upgradenextbutton.Text = "Próximo >"
            closebutton.Text = "Fechar"
            ToolStripStatusLabel1.Text = "Aguardando a entrada do usuário ..."
            Me.Update()
        End If
    End Sub

    Public Function Quote(ByVal s As String) As String
        ' Wraps the string in literal double quotes, so C:\Program Files becomes "C:\Program
        ' Files" and a path with spaces stays one argument on a command line.
        Return """" & s & """"
    End Function

    Public Function PermissionsAllFilesInFolder(ByVal FolderPath As String) As Boolean
        ' Only files directly in the folder are listed, and subfolders and their files are left
        ' alone. A missing folder makes GetFiles throw to the caller.
        Dim files() As String = Directory.GetFiles(FolderPath)
        Dim filepath As String
        For Each filepath In files
            ' A file with read-only, hidden, archive or any other flag is reset to Normal, which
            ' clears all of them so the file can later be overwritten or deleted.
            If File.GetAttributes(filepath) <> FileAttributes.Normal Then
                File.SetAttributes(filepath, FileAttributes.Normal)
            End If
        Next
    End Function

    Public Function killprocess(processname As String) As Object
        ' Takes a snapshot of running processes, so processes that start after this call are not
        ' seen.
        Dim processes() As Process = Process.GetProcesses
        For counter = 0 To processes.GetUpperBound(0)
            ' ProcessName carries no ".exe" extension, so the caller must pass a name such as
            ' "notepad". Every matching process is killed, not just the first.
            If processes(counter).ProcessName = processname Then
                processes(counter).Kill()
            End If
        Next
    End Function

End Class
