' The program's own wrapper of a DbArchive client session (connect, logon, document type cache), over
' DbArchiveLib's DbArchiveClient and DbArchiveIF; the SID logon and archive initialisation, which
' DbArchiveIF does not declare, go to the DbCSArchive client directly.
Imports System.Text
Imports DbArchiveLib

Public Class DbArchive
    Inherits DbArchiveClient

    Private myTables As New List(Of rowFormatStruct)

    ''' <summary>The connection handle, or Nothing when the server does not answer.</summary>
    Public Function DbCSConnect(ByVal server As String, ByVal port As Integer) As Object
        Dim handle As Integer = RemoteConnect(server, port)
        If handle = 0 Then Return Nothing
        Return handle
    End Function

    ''' <summary>The logon token, 0 when the logon fails; securityLevel gets the server's fail reason.</summary>
    Public Function DbCSLogon(ByVal user As String, ByVal pwd As String, Optional ByRef securityLevel As Integer = 0) As Integer
        Return RemoteLogOn(user, pwd, securityLevel)
    End Function

    ''' <summary>Logs on with a DbLogin SID string: the logon token, 0 when the logon fails.</summary>
    Public Function DbCSSIDLogon(ByVal sid As String) As Integer
        Dim reply As Integer
        ClearDocCache()
        Me.SID = DbCSArchive.ArchiveClient.DbCSSIDLogon(Connection, sid, reply)
        Return Me.SID
    End Function

    Public Function DbCSInitialiseArchive() As Integer
        Return DbCSArchive.ArchiveClient.DbCSInitialiseArchive(Connection)
    End Function

    Public Function DbCSLogoff() As Integer
        ClearDocCache()
        Return RemoteLogOff(Connection)
    End Function

    Public Sub ClearDocCache()
        For Each t As rowFormatStruct In myTables
            DbArchiveIF.DbCSReleaseDocumentTypeHandle(t.alDocNo)
        Next
        myTables.Clear()
        ClearDocumentTypes()
    End Sub

    ''' <summary>Reads every document type of the archive with its fields: 0 when done, -1 without a logon.</summary>
    Public Function GetDocumentCache() As Integer
        ClearDocCache()
        Dim count As Integer = DbArchiveIF.DbCSGetNumDocumentTypes(Connection)
        If count < 0 Then Return -1
        For n As Integer = 0 To count - 1
            Dim hdoctype As Integer = DbArchiveIF.DbCSGetDocumentTypeN(Connection, n)
            If hdoctype = 0 Then Return -1
            Dim t As New rowFormatStruct
            t.alDocNo = hdoctype
            t.name = Text(Function(sb) DbArchiveIF.DbCSGetDocumentTypeName(hdoctype, sb, sb.Capacity))
            t.displayName = Text(Function(sb) DbArchiveIF.DbCSGetDocumentTypeDisplayName(hdoctype, sb, sb.Capacity))
            t.flags = CUInt(DbArchiveIF.DbCSGetDocumentFlags(hdoctype))
            t.columnCount = DbArchiveIF.DbCSGetNumFields(hdoctype)
            ReDim t.columns(t.columnCount - 1)
            For pos As Integer = 0 To t.columnCount - 1
                Dim c As New colFormatStruct
                Dim p As Integer = pos
                c.name = Text(Function(sb) DbArchiveIF.DbCSGetFieldName(hdoctype, p, sb, sb.Capacity))
                c.displayName = Text(Function(sb) DbArchiveIF.DbCSGetFieldDisplayName(hdoctype, p, sb, sb.Capacity))
                c.comment = Text(Function(sb) DbArchiveIF.DbCSGetFieldComment(hdoctype, p, sb, sb.Capacity))
                c.fieldType = DbArchiveIF.DbCSGetFieldType(hdoctype, pos, c.maxLen)
                c.size = DbArchiveIF.DbCSGetFieldSize(hdoctype, pos)
                c.offset = t.rowBufferSize
                c.flags = CUInt(DbArchiveIF.DbCSGetFieldFlags(hdoctype, pos))
                t.rowBufferSize += c.size
                t.columns(pos) = c
            Next
            myTables.Add(t)
        Next
        Return 0
    End Function

    Private Shared Function Text(ByVal fetch As Func(Of StringBuilder, Integer)) As String
        Dim sb As New StringBuilder(256)
        If fetch(sb) <= 0 Then Return ""
        Return sb.ToString
    End Function

    Public ReadOnly Property tableCount() As Integer
        Get
            Return myTables.Count
        End Get
    End Property

    Public ReadOnly Property tables() As List(Of rowFormatStruct)
        Get
            Return myTables
        End Get
    End Property

    ''' <summary>The cached document type of that name (any case), or Nothing.</summary>
    Public Function FindTable(ByVal name As String) As rowFormatStruct
        Return myTables.Find(Function(t) String.Equals(t.name, name, StringComparison.OrdinalIgnoreCase))
    End Function
End Class
