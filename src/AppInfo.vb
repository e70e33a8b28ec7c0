' Holds the application's fixed text and its device folder paths as constants, and reports the
' running assembly's version through an instance property.
Imports System.Reflection.Assembly

Public Class AppInfo
    Public Const Title As String = "CFI Fielder"
    Public Const Description As String = "CFI Field Data Recording System"
    Public Const Copyright As String = "Developed by QUARARA  2010"
    Public Const CompanyName As String = "QUARARA"
    Public Const RequiredRecordVersion As String = "2.0"

    Public Const AppFilePath As String = "\Program Files\CFIFielder\"
    Public Const FieldCodeFile As String = "FieldCodes.txt"
    Public Const DocumentFolder As String = "CFI Plots"
    ''' <summary>
    ''' The full paths repeat the folder names declared beside them, so renaming a folder means
    ''' changing both its name and its path constants.
    ''' </summary>
    Public Const DocumentFolderPath As String = "\My Documents\CFI Plots"
    Public Const InWorkFolder As String = "In Work"
    Public Const InWorkFolderPath As String = "\My Documents\CFI Plots\In Work"
    Public Const FinishedFolder As String = "Finished"
    Public Const FinishedFolderPath As String = "\My Documents\CFI Plots\Finished"

    Public ReadOnly Property Version() As String
        Get
            ' Read from the executing assembly's metadata at run time, so it follows the build,
            ' unlike the fixed RequiredRecordVersion.
            Return GetExecutingAssembly().GetName.Version.ToString
        End Get
    End Property
End Class
