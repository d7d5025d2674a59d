Imports System.IO

''' <summary>
''' Values of this program's run and folders, and the document server's session, which the
''' document server's own desktop programs write to their common store (ETBox).
''' </summary>
Public Class localSettings

    Shared etboxSettings As settingsCS.settingsHandler = settingsCS.settingsHandler.defaultInCommonApplicationDataFromETBox("")

    Public Shared Property lastProgramVersion As Version
    Public Shared Property rutaPrograma As String

    ''' <summary>The form templates (*.xml); created on first read, ends in a separator.</summary>
    Public Shared ReadOnly Property rutaCarpetaFormularios As String
        Get
            Return folder("Formularios")
        End Get
    End Property

    ''' <summary>The forms filled in from a template; created on first read, ends in a separator.</summary>
    Public Shared ReadOnly Property rutaCarpetaFormulariosCreados As String
        Get
            Return folder("Formularios creados")
        End Get
    End Property

    ''' <summary>
    ''' Written with "\" as the print folder is (printerBrain), so the signing program takes the
    ''' paths it is given as absolute.
    ''' </summary>
    Private Shared Function folder(ByVal name As String) As String
        Dim dir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\IxneNix\" & name & "\"
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Public Shared ReadOnly Property token As String
        Get
            Return etboxSettings.getValue("token", "")
        End Get
    End Property

    Public Shared ReadOnly Property computerId As String
        Get
            Return etboxSettings.getValue("computerId", "")
        End Get
    End Property

    Public Shared ReadOnly Property userName As String
        Get
            Return etboxSettings.getValue("userName", "")
        End Get
    End Property

    Public Shared ReadOnly Property OTLK_selectedCompanyId As String
        Get
            Return etboxSettings.getValue("OTLK_selectedCompanyId", "")
        End Get
    End Property

End Class
