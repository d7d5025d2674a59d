' Stand-in for the printer's updater program (outside this project): there is never an update.
' Started plainly it ends at once; with /feedback it says so first.
Module Program
    Sub Main(args As String())
        If args.Contains("/feedback") Then
            System.Windows.Forms.MessageBox.Show("No hay actualizaciones disponibles.", "Impresora virtual de ET Firma")
        End If
    End Sub
End Module
