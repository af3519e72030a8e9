' Declares the controls of a Windows Forms form and handles its disposal. The class is marked
' designer-generated and declared Partial, so more of its members can sit in other declarations of
' the same class. The constructor makes one call, InitializeComponent, and every control field
' stays Nothing until some code assigns it. Dispose frees the components container only on
' explicit disposal, then always hands off to the base Form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class upgrademode
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any setup added to the constructor belongs after InitializeComponent, since that is the only
    ''' work done at construction and nothing it prepares exists before it returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the
        ' form's own window resources are still released.
        Try
            ' disposing is False when the call comes from finalization, where other managed
            ' objects must not be touched. components can also be Nothing if nothing was ever
            ' placed in it, hence both checks.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing disposing through lets the base Form make the same managed-versus-finalizer
            ' distinction for its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses. Assigning a new object to
    ''' one of these fields moves those handlers to it and detaches them from the old one.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents upgradenextbutton As System.Windows.Forms.Button
    Friend WithEvents closebutton As System.Windows.Forms.Button
    ''' <summary>
    ''' Friend access means any code in the same assembly can read or overwrite these text boxes
    ''' directly, not only this form.
    ''' </summary>
    Friend WithEvents faxingfound As System.Windows.Forms.TextBox
    Friend WithEvents mailfoundtb As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents dbcapturefound As System.Windows.Forms.TextBox
    Friend WithEvents dbarchivefound As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents dbcapturelicencefound As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents dbarchivelicencefoundtb As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents faxinglicencefoundtb As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents maillicencefoundtb As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' The progress bar and ToolStripStatusLabel1 are tool strip items and need a host strip such
    ''' as StatusStrip1 to be shown.
    ''' </summary>
    Friend WithEvents ToolStripToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents newlicencebrowse As System.Windows.Forms.Button
    Friend WithEvents licencelocation As System.Windows.Forms.TextBox
    ''' <summary>
    ''' FolderBrowserDialog1 and OpenFileDialog1 are dialogs rather than controls. They only appear
    ''' when code calls ShowDialog on them.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents backbutton As System.Windows.Forms.Button
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents folderpcd As System.Windows.Forms.GroupBox
    Friend WithEvents folderpoolpwd As System.Windows.Forms.TextBox
    Friend WithEvents folderpooluser As System.Windows.Forms.TextBox
    Friend WithEvents folderlang As System.Windows.Forms.TextBox
    Friend WithEvents folderfoldertb As System.Windows.Forms.TextBox
    Friend WithEvents folderaliasname As System.Windows.Forms.TextBox
    Friend WithEvents langcbbox As System.Windows.Forms.ComboBox
    Friend WithEvents poolaliaspass As System.Windows.Forms.TextBox
    Friend WithEvents poolaliascb As System.Windows.Forms.ComboBox
    Friend WithEvents poolaliasuser As System.Windows.Forms.TextBox
    Friend WithEvents poolaliasname As System.Windows.Forms.TextBox
    Friend WithEvents solugb As System.Windows.Forms.GroupBox
    Friend WithEvents browseforsollutionsxml As System.Windows.Forms.Button
    Friend WithEvents solutionsxmltb As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents foldersxmltb As System.Windows.Forms.TextBox
    Friend WithEvents x3webservername As System.Windows.Forms.TextBox
    Friend WithEvents x3webserverport As System.Windows.Forms.TextBox
    Friend WithEvents x3printservername As System.Windows.Forms.TextBox
    Friend WithEvents x3printserverport As System.Windows.Forms.TextBox
    Friend WithEvents actualinstalldir As System.Windows.Forms.TextBox
    Friend WithEvents updatedtb As System.Windows.Forms.TextBox
    Friend WithEvents dbwebqdotini As System.Windows.Forms.TextBox
    Friend WithEvents r10installedalready As System.Windows.Forms.TextBox
End Class
