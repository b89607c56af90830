''' <summary>
''' One message of an import: what happened, how bad it is and the text it names, such as the
''' section of an unknown entry or the part name of an unmatched instance.
''' </summary>
Public Class clsImportError
    Public Enum enumCodes
        IDFBoardFileNotFound
        SpecificTextSection
        NoExtrusions
        BoardImportError
        MissingComponent
        MissingRefExtrusion
    End Enum

    Public Enum enumSeverity
        [Error]
        Warning
    End Enum

    Public ErrorCode As enumCodes
    Public ErrorSeverity As enumSeverity
    Public ErrorLine As Integer
    Public ErrorString As String
End Class
