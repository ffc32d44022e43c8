Imports clsFileXmlIva2018

Module modEsempio
    ''' <summary>
    ''' Ogni argomento e' un errore "numero:descrizione": stampa la risposta di GestioneERRORE e avanza la barra.
    ''' </summary>
    Sub Main(wArgomenti As String())
        Dim oForm As New frmImportZIP
        oForm.Pbar.Maximum = wArgomenti.Length
        oForm.Show()
        Windows.Forms.Application.DoEvents()
        For Each wArgomento In wArgomenti
            Dim wParti = Split(wArgomento, ":", 2)
            Console.WriteLine(wParti(0) & " " & GestioneERRORE(wParti(0), wParti(1), "Esempio"))
            oForm.Pbar.Value += 1
            Windows.Forms.Application.DoEvents()
        Next
        oForm.Close()
    End Sub
End Module
