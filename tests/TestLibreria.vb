Imports System.Windows.Forms
Imports clsFileXmlIva2018
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test cases run one after another because each uses port 8766 and the same registry settings;
''' xUnit builds a new instance per test, so the constructor and Dispose run around every case.
''' </summary>
Public Class TestLibreria
    Implements IDisposable

    Private oAscolto As New Net.HttpListener
    Private WithEvents oTimer As New Timer With {.Interval = 300}
    Private wTitolo As String

    Public Sub New()
        oAscolto.Prefixes.Add("http://localhost:8766/")
        ' Points the error client at this test's listener instead of its default address.
        SaveSetting("MondoAbacoGestioneErrore", "Rest", "Url", "http://localhost:8766/")
    End Sub

    ''' <summary>Chiude il messaggio aperto da GestioneERRORE e ne annota il titolo.</summary>
    Private Sub oTimer_Tick() Handles oTimer.Tick
        oTimer.Stop()
        ' wTitolo stays Nothing when no window opens before the call returns, which
        ' RispostaDelServizio checks.
        wTitolo = Application.OpenForms(0).Text
        Application.OpenForms(0).Close()
    End Sub

    ''' <summary>
    ''' A WinForms timer ticks only while a message loop runs, such as that of a modal dialog opened
    ''' inside GestioneERRORE.
    ''' </summary>
    Private Function Chiama(wNumero As Integer) As String
        oTimer.Start()
        Chiama = GestioneERRORE(wNumero, "Disco pieno", "Prova")
        oTimer.Stop()
    End Function

    ''' <summary>
    ''' An empty reply from the service is expected to count as "Y".
    ''' </summary>
    <Theory, InlineData("Y", "Y"), InlineData("", "Y"), InlineData("N", "N")>
    Sub RispostaDelServizio(wRisposta As String, wAttesa As String)
        oAscolto.Start()
        SaveSetting("IVAPeriodica2018", "Costanti", "Rel", "9.8.7")
        Dim wTesto = ""
        ' The continuation answers the request while Chiama blocks this thread.
        Dim oServizio = oAscolto.GetContextAsync().ContinueWith(
            Sub(oCtx)
                wTesto = New IO.StreamReader(oCtx.Result.Request.InputStream).ReadToEnd()
                oCtx.Result.Response.Close(Text.Encoding.UTF8.GetBytes(wRisposta), True)
            End Sub)
        Assert.Equal(wAttesa, Chiama(7))
        ' Waiting ensures wTesto is filled before the assertion below.
        oServizio.Wait()
        Assert.Contains("Rel.: 9.8.7" & vbCr & "GestioneErrore: Prova" & vbCr & "Errore: 7, Disco pieno", wTesto)
        Assert.Null(wTitolo)
    End Sub

    <Fact>
    Sub ServerDatiNonInLinea()
        oAscolto.Start()
        Dim oRichiesta = oAscolto.GetContextAsync()
        Assert.Equal("N", Chiama(-2147467259))
        Assert.Equal("Errore di rete o disco", wTitolo)
        ' No request may reach the listener within 500 ms for this error number.
        Assert.False(oRichiesta.Wait(500))
    End Sub

    <Fact>
    Sub ServizioIrraggiungibile()
        ' The listener is never started here, so the upload cannot connect.
        Assert.Equal("N", Chiama(7))
        Assert.Equal("Controllo:", wTitolo)
    End Sub

    <Fact>
    Sub FinestraDiAvanzamento()
        Using oForm As New frmImportZIP
            oForm.Pbar.Maximum = 2
            oForm.Show()
            oForm.Pbar.Value += 2
            Application.DoEvents()
            Dim oSchermo = Screen.PrimaryScreen.WorkingArea
            Assert.Equal(FormBorderStyle.None, oForm.FormBorderStyle)
            ' Integer division: a 1920-pixel working area puts the centre at 960.
            Assert.Equal(oSchermo.Width \ 2, oForm.Left + oForm.Width \ 2)
            Assert.Equal(oSchermo.Height \ 2, oForm.Top + oForm.Height \ 2)
            Assert.Equal(2, oForm.Pbar.Value)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oAscolto.Close()
        ' DeleteSetting raises an error when the key is absent, so this keeps the second delete
        ' running.
        On Error Resume Next
        DeleteSetting("MondoAbacoGestioneErrore")
        DeleteSetting("IVAPeriodica2018", "Costanti", "Rel")
    End Sub
End Class
