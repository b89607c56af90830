''' <summary>
''' What an import returns: the model in objECAD and what the file says of itself. A new model is
''' in millimetres.
''' </summary>
Public Class clsECADRevisions
    Public Enum eSourceFormat
        IDF
    End Enum

    Public Enum AppType
        eNotSpecified
        eMCAD
        eMentorCAE
        eDWG
        eMFG
    End Enum

    Public Enum IDFUnits
        MM
        Inch
    End Enum

    Public objECAD As New clsUDTDEF
    Public SourceFormat As eSourceFormat
    Public SourceAppType As AppType
    Public Units As IDFUnits
    Public BoardName As String
    Public ECADFilePath As String
    Public ECADLibraryFilePath As String
    Public SourceAppVendor As String
    Public SourceAppName As String
    Public SourceAppVersion As String
    Public IDF_Tx_Name As String
    Public IDF_Tx_Version As String
    Public Comment As String
End Class
