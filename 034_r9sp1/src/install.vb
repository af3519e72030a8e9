' Two shared wrappers forward to native helpers: one fills a StringBuilder with the short form of
' a path and copies it into a ByRef string, the other hands data-source configuration arguments
' straight through. Constants give names to values for those calls.
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports System.Runtime.InteropServices
Imports System.Reflection.Assembly
Imports System.Net.Mail
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.Diagnostics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class install
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Const vbAPINull As Integer = 0
    Const ODBC_ADD_DSN As Short = 4

    Shared Function GetShortPathName(ByVal lpszLongPath As String, ByRef lpszShortPath As String, ByVal cchBuffer As Int32) As Int32
        ' The buffer's capacity equals cchBuffer, the size the native call is told it may write
        ' into.
        Dim buffer As New System.Text.StringBuilder(cchBuffer)
        GetShortPathName = Win32.TempFiles.GetShortPathName(lpszLongPath, buffer, cchBuffer)
        ' The caller gets the path text here, while the function's result is whatever count the
        ' native call returned.
        lpszShortPath = buffer.ToString()
    End Function
    Private Shared Function SQLConfigDataSource(ByVal hwndParent As Int32, ByVal ByValfRequest As Int32, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Int32
        Return Win32.Odbccp32.SQLConfigDataSource(hwndParent, ByValfRequest, lpszDriver, lpszAttributes)
    End Function

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally, so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
