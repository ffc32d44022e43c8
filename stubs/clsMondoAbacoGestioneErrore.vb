' Stand-in for the maker's error-reporting client and its REST service.

''' <summary>
''' Invia la segnalazione all'indirizzo dell'impostazione "Url"; se non lo raggiunge solleva l'eccezione.
''' </summary>
Public Class clsMondoAbacoGestioneErrore
    Friend Shared Function Indirizzo() As String
        Return GetSetting("MondoAbacoGestioneErrore", "Rest", "Url", "http://localhost:8765/")
    End Function

    Public Function GestioneErroreRest_Y_N(wTesto As String) As String
        Using oClient As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            Return oClient.UploadString(Indirizzo(), wTesto)
        End Using
    End Function
End Class

''' <summary>
''' Servizio: accoda ogni segnalazione a GestioneErrore.log e risponde "Y", o "N" se non la conserva.
''' </summary>
Module modServizio
    Sub Main()
        Dim oAscolto As New Net.HttpListener
        oAscolto.Prefixes.Add(clsMondoAbacoGestioneErrore.Indirizzo())
        oAscolto.Start()
        Do
            Dim oCtx = oAscolto.GetContext(), wRisp = "Y"
            Try
                IO.File.AppendAllText("GestioneErrore.log", New IO.StreamReader(oCtx.Request.InputStream).ReadToEnd() & vbLf & vbLf)
            Catch
                wRisp = "N"
            End Try
            oCtx.Response.Close(Text.Encoding.UTF8.GetBytes(wRisp), True)
        Loop
    End Sub
End Module
