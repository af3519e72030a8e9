Imports System
Imports System.Collections.Generic
Imports System.Text
Imports Infragistics.Win.UltraWinToolbars
Imports DbLoginLib

Imports ZALBEREN.Globalization
''' <summary>
''' Host entry points are all Shared, so these fields hold one copy per process, shared by every
''' call from the host.
''' </summary>
Public Class DbLExtension

    Private Shared ptb As ToolStrip 'parent toolbar
    Public Shared myIF As DbLIF 'dblogin interface
    Public Shared SIDStr As String 'parent SID string
    Public Shared myButton As ButtonTool 'my DbLogin interface menu button


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByRef parentForm As Form)

        MyBase.New()
    End Sub

    'Add menu options to DbLogin
    'Render the interface, set up menu if any
    'Warning: can't call parent's methods in here
    Public Shared Sub InitIF(ByVal parentSIDStr As String, ByVal parentForm As Form, ByVal parentIF As Object)
        'save the string
        SIDStr = parentSIDStr
        ' Any failure here is shown in a message box and not passed back to the host; myButton may
        ' then stay Nothing, and ReloadTooltip does nothing.
        Try

            'open connection to dblogin interface
            myIF = parentIF

            'add a button
            myButton = myIF.AddButton(GetName(), "", "", My.Resources.Send__Email__Forward32)
            If Not myButton Is Nothing Then myButton.SharedProps.ToolTipText = MessageFactory.GetString("EMAILMAP_TOOLTIP", "DbArchive Email Mappings Editor")

        Catch ex As Exception
            MsgBox(ex)
        End Try
    End Sub
    'reload my tooltip (labels)
    Public Shared Sub ReloadTooltip()
        If Not myButton Is Nothing Then myButton.SharedProps.ToolTipText = MessageFactory.GetString("EMAILMAP_TOOLTIP", "DbArchive Email Mappings Editor")
    End Sub

    'runs on app start, returns name of the extension
    Public Shared Function GetName() As String
        Return ("DbArchiveEmailsEditor")
    End Function

    'Called when we doing setup to get a string for what a parameter is allowed to be
    Public Shared Function GetAllowedParamValues(ByVal envName As String, ByVal appName As String, ByVal userName As String, ByVal paramName As String) As String
        'nothing to set for now
        Return ("")
    End Function

    'when we run setup in dblogin, we let an extension ask for values for its own parameters
    'by passing current user's value, if set, or default value, otherwise
    'normally just return curValue if you don't want this parameter reset for the user or complex parameter content
    'user name helps here if you have complex rules (e.g. for date parameter, person can not resubmit until ready date)
    Public Shared Function GetStringParamValue(ByVal fullXML As String, ByVal userName As String, ByVal paramName As String, ByVal curValue As String) As String
        Select Case paramName
            Case "AccessLevel"
                ' InputBox returns an empty string on Cancel, so cancelling clears the access
                ' level.
                Return (InputBox("Enter new access level", , curValue))
        End Select
        ' Every other parameter keeps the user's current value.
        Return (curValue)
    End Function

    'run plug-in
    'This can be called again if already running, in which case set the focus to it
    Public Shared Sub ButtonClick(ByVal key As String)
        ' Must match the name returned by GetName.
        If key = "DbArchiveEmailsEditor" Then
            'here run the plugin
            Dim f As New EmailEditorMainForm
            f.SIDStr = SIDStr
            ' The editor is modal, and a form shown with ShowDialog is not disposed when closed,
            ' hence the explicit Dispose.
            f.ShowDialog()
            f.Dispose()
        End If
    End Sub

    'return top DBA version to be packaged with (will reject to install if not compatible)
    Public Shared Function GetVersion() As Integer
        Return (20200)
    End Function

    'DbLogin globally reauthenticates and sends us a new string
    Public Shared Sub SetSIDStr(ByVal newSID As String)
        SIDStr = newSID
    End Sub

    'let extensions know the list of servers in DbLogin
    'hive server string
    Public Shared Function GetServerListXML() As String
        'load server list
        Dim sl As String = myIF.GetServerListXML()
        ' Callers always get a string, empty when the host returns no list.
        If sl Is Nothing Then sl = ""
        Return (sl)
    End Function

End Class
