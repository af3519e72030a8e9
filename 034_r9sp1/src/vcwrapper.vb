' Hold the layout of a record format: rowFormatStruct lists its columns as colFormatStruct
' entries, each with name, size, type, offset, index and range fields. Copying a row format
' rebuilds the column array and copies each column on its own, so the copy shares no column
' objects with the source.
Imports System.Security.Cryptography
Imports Microsoft.Win32


Public Class colFormatStruct
    Public name As String
    Public displayName As String
    Public comment As String
    Public maxLen As Integer

    Public size As Integer
    Public fieldType As Integer
    Public offset As Integer

    Public indexed As Integer
    Public indexLen As Integer
    Public flags As UInteger

    Public min As Integer
    Public max As Integer

    Public dmin As Double
    Public dmax As Double

    ''' <summary>
    ''' Copies each field one by one, and the String fields share their values, which are immutable.
    ''' </summary>
    Function Copy() As colFormatStruct
        Copy = New colFormatStruct
        Copy.name = Me.name
        Copy.displayName = Me.displayName
        Copy.comment = Me.comment
        Copy.maxLen = Me.maxLen
        Copy.size = Me.size
        Copy.fieldType = Me.fieldType
        Copy.offset = Me.offset
        Copy.indexed = Me.indexed
        Copy.indexLen = Me.indexLen
        Copy.flags = Me.flags
        Copy.min = Me.min
        Copy.max = Me.max
        Copy.dmin = Me.dmin
        Copy.dmax = Me.dmax
    End Function
End Class


Public Class rowFormatStruct

    Public name As String
    Public columnCount As Integer
    Public rowBufferSize As Integer
    Public alDocNo As Integer
    Public flags As UInteger
    Public displayName As String
    Public columns() As colFormatStruct
    Public fileName As String
    Public headerSize As Integer


    Public locked As Integer
    Public loaded As Integer

    ''' <summary>
    ''' Fills an existing instance; locked and loaded are not copied, so newRFS keeps its own values
    ''' for them.
    ''' </summary>
    Public Sub CopyTo(ByRef newRFS As rowFormatStruct)
        newRFS.name = Me.name
        newRFS.columnCount = Me.columnCount
        newRFS.rowBufferSize = Me.rowBufferSize
        newRFS.alDocNo = Me.alDocNo
        newRFS.flags = Me.flags
        newRFS.displayName = Me.displayName
        newRFS.fileName = Me.fileName
        newRFS.headerSize = Me.headerSize

        ' The resize drops the target's old columns, and a columnCount of 0 gives ReDim (-1), an
        ' empty array.
        ReDim newRFS.columns(Me.columnCount - 1)

        ' Indices run from 0 to columnCount-1, so 3 columns copies entries 0, 1 and 2, and columns
        ' must hold that many non-null entries.
        For col = 1 To Me.columnCount
            newRFS.columns(col - 1) = Me.columns(col - 1).Copy
        Next
    End Sub

    ''' <summary>
    ''' Works like CopyTo but builds a new instance, whose locked and loaded stay zero.
    ''' </summary>
    Function Copy()
        Dim newRFS As New rowFormatStruct
        Dim col As Integer

        newRFS.name = Me.name
        newRFS.columnCount = Me.columnCount
        newRFS.rowBufferSize = Me.rowBufferSize
        newRFS.alDocNo = Me.alDocNo
        newRFS.flags = Me.flags
        newRFS.displayName = Me.displayName
        newRFS.fileName = Me.fileName
        newRFS.headerSize = Me.headerSize

        ReDim newRFS.columns(Me.columnCount - 1)

        For col = 1 To Me.columnCount
            newRFS.columns(col - 1) = Me.columns(col - 1).Copy
        Next

        Copy = newRFS
    End Function
End Class
