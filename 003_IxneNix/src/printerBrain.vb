Imports System
Imports System.Threading

Public Class printerBrain

    Public Sub New()

    End Sub

    Public Sub check()
        Dim filesDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\IxneNix\Files"

        Dim filesFiles As String() = IO.Directory.GetFiles(filesDirectory)

        For Each filesFile As String In filesFiles
            Dim fi = New IO.FileInfo(filesFile)

            If Now.Subtract(fi.CreationTime).TotalSeconds > 7 Then

                Try
                    IO.File.Delete(filesFile)
                Catch ex As Exception

                End Try

            Else
                Dim countTry = 0

                Do

                    If fileInUse(filesFile) Then
                        ' esperar
                        Thread.Sleep(2000)
                    End If

                    countTry += 1
                Loop Until countTry > 20
            End If
        Next

        filesFiles = IO.Directory.GetFiles(filesDirectory)

        If filesFiles.Length > 0 Then
            For Each filesFile As String In filesFiles
                If Not filesFile.EndsWith("_signed.pdf") Then
                    Dim fileOutput As String = filesFile.Replace(".ps", ".pdf")

                    Shell("""" + Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\gs\gs9.22\bin\gswin32c.exe"" -q -dNOPAUSE -dBATCH -sDEVICE=pdfwrite -sOutputFile=""" + fileOutput + """ -c save pop -f """ + filesFile + """", AppWinStyle.MinimizedFocus, True)

                    If IO.File.Exists(fileOutput) Then
                        Dim signProcess As Process = System.Diagnostics.Process.Start("ETFirma API.exe", "src=""" + fileOutput + """")
                        signProcess.WaitForExit()

                        Dim signedFile = fileOutput.Replace(".pdf", "_signed.pdf")

                        If IO.File.Exists(signedFile) Then

                            Dim saveSignedFileForm = New saveSignedDocument(signedFile)

                            saveSignedFileForm.ShowDialog()

                        End If

                    End If
                End If
            Next

        End If

    End Sub

    Private Sub openForm()

    End Sub

    Private Function fileInUse(sFile As String) As Boolean
        Dim flag As Boolean = False

        If IO.File.Exists(sFile) Then

            Try

                Using File As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)

                End Using

            Catch
                flag = True
            End Try

        End If

        Return flag

    End Function

End Class
