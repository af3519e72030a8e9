''' <summary>
''' One e-mail mapping of the DbArchive settings: a field of an archive table and the e-mail field
''' (SENDER, RECIPIENT, ...) that fills it.
''' </summary>
Public Structure EmailMapping
    Public TableName As String
    Public FieldName As String
    Public EmailField As String
End Structure
