Imports System.Runtime.InteropServices

''' <summary>A test that needs SQLite: its native library ships only for x86-64.</summary>
Public Class SQLiteFactAttribute
    Inherits FactAttribute

    Public Sub New()
        If RuntimeInformation.ProcessArchitecture <> Architecture.X64 Then
            Skip = "Skipped: System.Data.SQLite ships its native SQLite.Interop.dll only for x86-64, and this machine is " & RuntimeInformation.ProcessArchitecture.ToString & "."
        End If
    End Sub
End Class

Public Module TestSupport

    ''' <summary>A new empty folder under the system temp folder.</summary>
    Public Function newFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "etfirma-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The words of every page of a PDF, joined by spaces.</summary>
    Public Function pdfText(ByVal path As String) As String
        Using document = UglyToad.PdfPig.PdfDocument.Open(path)
            Return String.Join(" ", document.GetPages().SelectMany(Function(p) p.GetWords()).Select(Function(w) w.Text))
        End Using
    End Function

    ''' <summary>Writes DAL settings of type SQLite for a new database file into folder.</summary>
    Public Sub saveSQLiteSettings(ByVal folder As String)
        DAL.databaseSettings.saveConnectionSettings(DAL.databaseSettings.SQLType.SQLite, "tests", Path.Combine(folder, "tests.sqlite"), "", "", "", "", "", "", folder)
    End Sub

End Module
