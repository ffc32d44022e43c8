''' <summary>
''' Turns an error into a "Y"/"N" answer: one error number shows a server-offline warning and
''' returns "N", while any other error's details are sent to an external error component whose reply
''' decides the result.
''' </summary>
Module basGestioneErrore
    Public Function GestioneERRORE(Numero As Integer, Descrizione As String, Dadove As String, Optional SenzaMessaggio As Boolean = False) As String
        Dim wRisp As String = "N"

        Try
            If Numero = -2147467259 Then
                MsgBox("Attenzione il server dati non è più in linea. Il programma verrà chiuso. (" & Dadove & " " & Descrizione & ").", MsgBoxStyle.Exclamation, "Errore di rete o disco")
                wRisp = "N" : GoTo EsciDallaFunzione
            End If

            Dim oGest As New MondoAbacoGestioneErrore.clsMondoAbacoGestioneErrore
            Dim wRespons As String
            ' The release comes from the stored settings under IVAPeriodica2018/Costanti, or
            ' "1.0.0" if none is saved.
            wRespons = oGest.GestioneErroreRest_Y_N("Programma: IVAPeriodica2018 creafilexml " & vbCr & _
                                "Rel.: " & GetSetting("IVAPeriodica2018", "Costanti", "Rel", "1.0.0") & vbCr & _
                                "GestioneErrore: " & Dadove & vbCr & _
                                "Errore: " & Numero & ", " & Descrizione & "")
            ' Only an exact "N" gives "N"; any other reply, even empty, gives "Y".
            If wRespons = "N" Then
                wRisp = "N"
            Else
                wRisp = "Y"
            End If
        Catch ex As Exception
            ' After an exception the result keeps its initial "N".
            MsgBox("Errore imprevisto.", vbCritical, "Controllo:")
        End Try

EsciDallaFunzione:
        Return wRisp
    End Function
End Module
