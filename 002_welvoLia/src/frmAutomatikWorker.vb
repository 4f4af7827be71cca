' Runs a repeating background synchronisation over the SYLADOR_schnittstellen rows whose var10 is
' 'True'. DROP rows send supplier orders of status 600 and request tracking for status 650. MARKT
' rows upload or delete articles and import orders. The Start click and each timer tick share one
' handler, which loads the rows into the Interfaces field and starts the BackgroundWorker, whose
' DoWork reads that field. DoWork writes progress to txtWorker only through Invoke and the
' delegates below, and a run that ends uncancelled restarts the timer, so runs repeat until Stop
' cancels the worker or halts the waiting timer.
Imports pelmeRa

Public Class frmAutomatikWorker
    ''' <summary>
    ''' Holds the rows of SYLADOR_schnittstellen with var10 = 'True'. cmdStart_Click fills it on the
    ''' UI thread and AutoWorker_DoWork reads it. It is only reassigned while the worker is not
    ''' busy, so a run never sees the list change.
    ''' </summary>
    Dim Interfaces As New ArrayList
    ''' <summary>
    ''' Each delegate matches one of the single-string writers below, so DoWork can call them
    ''' through Invoke and txtWorker is only touched on the UI thread that owns it.
    ''' </summary>
    Private Delegate Sub d_AbgleichSchreiben(ByVal AbgleichText As String)
    Private Delegate Sub d_FehlerMeldungSchreiben(ByVal FehlerText As String)
    Private Delegate Sub d_WarnungSchreiben(ByVal WarnungsText As String)
    Private Delegate Sub d_txtEBestellungenSchreiben(ByVal txtEBestellungenText As String)
    Private Delegate Sub d_txtMArtikelSchreiben(ByVal txtMArtikelText As String)

    ''' <summary>
    ''' Appends one line ending in CR LF. AbgleichSchreiben and WarnungSchreiben do the same and
    ''' differ only in which messages are routed to them.
    ''' </summary>
    Private Sub FehlerMeldungSchreiben(ByVal FehlerText As String)
        txtWorker.Text += FehlerText + Chr(13) + Chr(10)
    End Sub
    Private Sub AbgleichSchreiben(ByVal AbgleichText As String)
        txtWorker.Text += AbgleichText + Chr(13) + Chr(10)
    End Sub
    ''' <summary>
    ''' Unlike the appending writers, this one and txtEBestellungenSchreiben replace the whole log
    ''' text with the given string.
    ''' </summary>
    Private Sub txtMArtikelSchreiben(ByVal txtMArtikelText As String)
        txtWorker.Text = txtMArtikelText
    End Sub
    Private Sub txtEBestellungenSchreiben(ByVal txtEBestellungenText As String)
        txtWorker.Text = txtEBestellungenText
    End Sub
    Private Sub WarnungSchreiben(ByVal WarnungsText As String)
        txtWorker.Text += WarnungsText + Chr(13) + Chr(10)
    End Sub
    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, for
    ''' example ab'c becomes ab''c. Nothing and DBNull become an empty string through
    ''' Convert.ToString. Every value concatenated into the queries below passes through it.
    ''' </summary>
    Private Function SqlWert(ByVal Wert As Object) As String
        Return Convert.ToString(Wert).Replace("'", "''")
    End Function
    ''' <summary>
    ''' Shared by the Start button and the timer, so a manual start and each scheduled run take the
    ''' same path.
    ''' </summary>
    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click, WorkerTimer.Tick
        ' The timer is stopped first so no further tick arrives during a run. Only
        ' RunWorkerCompleted starts it again, after a run that was not cancelled. If a tick finds
        ' the worker still busy, nothing else happens and the timer waits for that restart.
        WorkerTimer.Stop()
        If AutoWorker.IsBusy <> True Then
            'Start a manual Topic       
            cmdStop.Enabled = True
            cmdStart.Enabled = False
            lblStatus.Text = "Läuft"
            ' reset Labels     
            txtWorker.Text = "Prüfe Schnittstellenkonfiguration" + Chr(13) + Chr(10)
            AbgleichSchreiben("Überprüfe API Anbindung")
            Dim kShop As New ArrayList

            ' NULL check dates and counts are replaced by '' and '0' in SQL, so these row values
            ' are never DBNull.
            kShop = dbArrayList(dbString, "SELECT email as email, apikey as apikey, CASE WHEN dLetzterCheck IS NULL THEN '' ELSE dLetzterCheck END as dLetzterCheck, CASE WHEN nPruefungen IS NULL THEN '0' ELSE nPruefungen END as nPruefungen FROM dbo.SYLADOR_api")
            AbgleichSchreiben("Starte Abgleich" + Chr(13) + Chr(10) + "Prüfe Schnittstellen")

            Interfaces = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE var10 = 'True'")
            ' Starts the worker only when at least one interface row was found.
            If Not Interfaces.Count <= 0 Then
                AutoWorker.RunWorkerAsync(New ArrayList() {Interfaces})
            Else
                ' With no interface the timer stays stopped from the first step, so no scheduled
                ' run follows until Start is pressed again.
                AbgleichSchreiben("Keine Schnittstelle Aktiviert, beende Ableich!")
                cmdStart.Enabled = True
            End If
        End If
    End Sub
    Private Sub txtWorker_TextChanged(sender As Object, e As EventArgs) Handles txtWorker.TextChanged
        ' Moving the caret to the end and scrolling keeps the newest log line visible after every
        ' write, whether it was appended or replaced.
        txtWorker.SelectionStart = txtWorker.Text.Length
        txtWorker.SelectionLength = 0
        txtWorker.ScrollToCaret()
    End Sub
    ''' <summary>
    ''' This handler runs on the UI thread. After a normal finish, Start stays disabled and the
    ''' timer schedules the next run; an error of the run is written to the log first.
    ''' </summary>
    Private Sub AutoWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles AutoWorker.RunWorkerCompleted
        ' Example: if DoWork finds no matching interface row, the index exception arrives here as
        ' e.Error and is logged. Cancelled is then false, so the Else branch still restarts the
        ' timer.
        If e.Error IsNot Nothing Then FehlerMeldungSchreiben("ERROR: " & e.Error.Message)
        ' Cancelled is true only when DoWork set e.Cancel after cmdStop requested cancellation.
        ' The UI then returns to idle and the timer is not restarted.
        If e.Cancelled Then
            AbgleichSchreiben("Worker auf Benutzerwunsch abgebrochen.")
            cmdStop.Enabled = False
            cmdStart.Enabled = True
            lblStatus.Text = "Beendet"
        Else
            WorkerTimer.Start()
            cmdStart.Enabled = False
        End If
        ' Two empty lines separate this run's log from the next one.
        AbgleichSchreiben(Chr(13) + Chr(10) + Chr(13) + Chr(10))
    End Sub
    Private Sub AutoWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles AutoWorker.DoWork
        ' Interfaces are handled one after another. For each row the DROP blocks or the three
        ' MARKT blocks run in that order, and any other branch value produces only the log line
        ' and the row lookup.
        For s As Integer = 0 To Interfaces.Count - 1
            ' The indexes follow the column order of SELECT * on SYLADOR_schnittstellen: 0 name, 1
            ' interface, 2 branch, 3 kShop. Reordering the table columns changes these values.
            Dim cName As String = Interfaces(s)(0)
            Dim cSchnittstelle As String = Interfaces(s)(1)
            Dim cBranch As String = Interfaces(s)(2)
            Dim cKShop As String = Interfaces(s)(3)
            ' The global ERPSystem is copied once per interface and handed to the article and
            ' order middleware calls.
            Dim cERPSystem As String = ERPSystem
            ' Invoke blocks this thread until the UI thread has appended the line, so the log
            ' order matches the processing order.
            Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Aktive Schnittstelle: " & cName & " für " & cSchnittstelle)
            ' The row is read again to get columns 8 and 3. If no row matches, SchnittstellenZeile(0)
            ' throws and the run ends.
            Dim SchnittstellenZeile As ArrayList = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_schnittstellen WHERE name = '" & SqlWert(cName) & "' AND var1 = '" & SqlWert(cSchnittstelle) & "' AND var2 = '" & SqlWert(cBranch) & "'")
            Dim cKFirma As String = SchnittstellenZeile(0)(8)
            Dim cLieferantennummer As String = SchnittstellenZeile(0)(3)
            ' Sends supplier orders of this company and supplier with status 600 one by one.
            ' GetLength(0) minus one is the last index: 3 orders give k = 0..2, and an empty
            ' result gives -1, so the loop body never runs.
            If cBranch = "DROP" Then
                Dim OpenOrder As Array = Array1(dbString, "SELECT tLB.kLieferantenBestellung as IntID FROM dbo.tLieferantenBestellung AS tLB WHERE tLB.kFirma = '" & SqlWert(cKFirma) & "' AND tLB.kLieferant = '" & SqlWert(cLieferantennummer) & "' AND tLB.nStatus = '600'")
                Dim AnzahlOpenOrder As Integer = OpenOrder.GetLength(0)
                AnzahlOpenOrder -= 1
                For k As Integer = 0 To AnzahlOpenOrder
                    ' Cancellation is checked before each order. Exit Sub with e.Cancel set makes
                    ' the completion handler take the cancelled path, leaving later orders and
                    ' interfaces unprocessed.
                    If (AutoWorker.CancellationPending = True) Then
                        e.Cancel = True
                        Exit Sub
                    Else
                        ' The result is only logged, so a failed send does not stop the loop. An
                        ' order still at status 600 is selected again by the next run.
                        Dim bResult As Boolean = clOrderMiddleware.SendDropshippingOrder(dbString, cERPSystem, cSchnittstelle, cName, OpenOrder(k), "Worker")
                        If bResult = True Then
                            Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "SUCCESS: Order " & OpenOrder(k) & " was send")
                        Else
                            Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "ERROR: Order " & OpenOrder(k) & " could not be send")
                        End If
                    End If
                Next
            End If
            If cBranch = "DROP" Then
                ' Same pattern for orders with status 650, for which tracking is requested
                ' instead; failures go to the error writer.
                Dim OpenTrackingOrder As Array = Array1(dbString, "SELECT tLB.kLieferantenBestellung as IntID FROM dbo.tLieferantenBestellung AS tLB WHERE tLB.kFirma = '" & SqlWert(cKFirma) & "' AND tLB.kLieferant = '" & SqlWert(cLieferantennummer) & "' AND tLB.nStatus = '650'")
                Dim AnzahlOpenTrackingOrder As Integer = OpenTrackingOrder.GetLength(0)
                AnzahlOpenTrackingOrder -= 1
                For k As Integer = 0 To AnzahlOpenTrackingOrder
                    If (AutoWorker.CancellationPending = True) Then
                        e.Cancel = True
                        Exit Sub
                    Else
                        Dim bResult As Boolean = clOrderMiddleware.GetDropshippingOrderTracking(dbString, cERPSystem, cSchnittstelle, cName, OpenTrackingOrder(k), "Worker")
                        If bResult = True Then
                            Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "SUCCESS: Tracking " & OpenTrackingOrder(k) & " received")
                        Else
                            Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "ERROR: Receiving Tracking Status of Order " & OpenTrackingOrder(k))
                        End If
                    End If
                Next
            End If
            ' Each of the three MARKT blocks reads the same config row again by interface and
            ' name. Config columns 4 and 1 feed the changed-article list, and column 2 feeds the
            ' full list.
            If cBranch = "MARKT" Then
                Dim MInterfaceConfig As New ArrayList
                MInterfaceConfig = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = '" + SqlWert(cSchnittstelle) + "' AND cSchnittstelleName = '" + SqlWert(cName) + "'")
                ' Continue For moves to the next interface. Without a config row, the order import
                ' and the second upload of this interface are skipped as well.
                If Not MInterfaceConfig.Count > 0 Then
                    Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Abgleich für  " + cSchnittstelle + " - " + cName + " beendet, Abgleich Konfiguration fehlerhaft, bitte Einstellungen neu vornehmen.")
                    Continue For
                End If
                'Erstelle Liste von Artikeln mit letzten Preisänderungen
                Dim MArtikelArrayList As New ArrayList
                ' Rows of this list carry the article key at index 1 and the value shown in the
                ' log at index 3.
                MArtikelArrayList = clAllgemein.kShopArtikelArrayListCheck(dbString, MInterfaceConfig(0)(4), cKShop, MInterfaceConfig(0)(1))
                Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), MArtikelArrayList.Count.ToString & " Artikel Updates gelesen")
                For i As Integer = 0 To MArtikelArrayList.Count - 1
                    If AutoWorker.CancellationPending = True Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' An article whose cAktiv is not 'Y' is deleted on the interface. An active
                    ' one goes through the shop lookup below.
                    If dbAbfrageEinfach(dbString, "SELECT cAktiv FROM dbo.tArtikel WHERE kArtikel = '" & SqlWert(MArtikelArrayList(i)(1)) & "' ") = "Y" Then
                        'Übergabe der Daten an Artikelupload
                        If dbAbfrageEinfach(dbString, "SELECT TOP 1 * FROM dbo.tArtikelShop WHERE kArtikel = '" & SqlWert(MArtikelArrayList(i)(1)) & "' AND kShop = '" & SqlWert(cKShop) & "'") IsNot "" Then
                            If clArticleMiddleware.SendArticleFull(dbString, cERPSystem, cSchnittstelle, cName, cBranch, MArtikelArrayList(i)(1), "Worker") = True Then
                                Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Artikel mit IntId: " & MArtikelArrayList(i)(3) & " wird aktualisiert")
                            Else
                                Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "Artikel : " & MArtikelArrayList(i)(3) & " konnte nicht aktualisiert werden")
                            End If
                        Else
                            If clArticleMiddleware.DeleteArticle(dbString, cERPSystem, cSchnittstelle, cName, cBranch, MArtikelArrayList(i)(1), "Worker") = True Then
                                Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Artikel mit IntId: " & MArtikelArrayList(i)(3) & " wurde gelöscht, da nicht mehr aktiv.")
                            Else
                                Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "Artikel : " & MArtikelArrayList(i)(3) & " konnte nicht gelöscht werden")
                            End If
                        End If
                    Else
                        If clArticleMiddleware.DeleteArticle(dbString, cERPSystem, cSchnittstelle, cName, cBranch, MArtikelArrayList(i)(1), "Worker") = True Then
                            Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Artikel mit IntId: " & MArtikelArrayList(i)(3) & " wurde gelöscht, da nicht mehr aktiv.")
                        Else
                            Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "Artikel : " & MArtikelArrayList(i)(3) & " konnte nicht gelöscht werden")
                        End If
                    End If
                    ' Waits 2000 ms per article. For example, 150 articles add 300 s of waiting,
                    ' as long as the timer interval. Like the order loops, these loops check for
                    ' cancellation once per article.
                    System.Threading.Thread.Sleep(2000)
                Next
                Dim MArtikelArrayList2 As New ArrayList
                ' Rows of this list carry the article key at index 0 and the logged value at index
                ' 8, unlike the changed-article list.
                MArtikelArrayList2 = clAllgemein.kShopArtikelArrayList(dbString, MInterfaceConfig(0)(2), cKShop)
                Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), MArtikelArrayList2.Count.ToString & " Artikel für 1. Abgleich gelesen")
                For j As Integer = 0 To MArtikelArrayList2.Count - 1
                    If AutoWorker.CancellationPending = True Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    'Übergabe der Daten an Artikelupload
                    If clArticleMiddleware.SendArticleFull(dbString, cERPSystem, cSchnittstelle, cName, cBranch, MArtikelArrayList2(j)(0), "Worker") = True Then
                        Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Artikel mit IntId: " & MArtikelArrayList2(j)(8) & " wird hochgeladen")
                    Else
                        Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "Artikel : " & MArtikelArrayList2(j)(8) & " konnte nicht hochgeladen werden")
                    End If
                    ' Same 2000 ms pause per article as in the update loop, so 100 articles add
                    ' 200 s to the run.
                    System.Threading.Thread.Sleep(2000)
                Next
            End If
            If cBranch = "MARKT" Then
                Dim MInterfaceConfig As New ArrayList
                MInterfaceConfig = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = '" + SqlWert(cSchnittstelle) + "' AND cSchnittstelleName = '" + SqlWert(cName) + "'")
                If Not MInterfaceConfig.Count > 0 Then
                    Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Abgleich für  " + cSchnittstelle + " - " + cName + " beendet, Abgleich Konfiguration fehlerhaft, bitte Einstellungen neu vornehmen.")
                    Continue For
                End If
                ' A NULL dLastImport is replaced by the database's current time. Orders are
                ' requested from one day before that point: a last import at 10:00 gives a start
                ' 24 hours earlier at 10:00. CStr formats that date with the current culture.
                Dim dLastImport As Date = Convert.ToDateTime(dbAbfrageEinfach(dbString, "SELECT CASE WHEN dLastImport IS NULL THEN GETDATE() ELSE dLastImport END FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = '" + SqlWert(cSchnittstelle) + "' AND cSchnittstelleName = '" + SqlWert(cName) + "'"))
                If clOrderMiddleware.GetOpenOrderList(dbString, ERPSystem, cSchnittstelle, cName, CStr(dLastImport.AddDays(-1)), "Worker") = True Then
                    Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Bestellungen erfolgreich importiert")
                Else
                    Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "Bestellungen konnten nicht importiert werden")
                End If
            End If
            If cBranch = "MARKT" Then
                Dim MInterfaceConfig As New ArrayList
                MInterfaceConfig = dbArrayList(dbString, "SELECT * FROM dbo.SYLADOR_tAbgleichConfig WHERE cSchnittstelle = '" + SqlWert(cSchnittstelle) + "' AND cSchnittstelleName = '" + SqlWert(cName) + "'")
                ' Here a missing config only logs the message. As this is the last block of the
                ' loop body, the effect matches Continue For.
                If MInterfaceConfig.Count <= 0 Then
                    Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Abgleich für  " + cSchnittstelle + " - " + cName + " beendet, Abgleich Konfiguration fehlerhaft, bitte Einstellungen neu vornehmen.")
                Else
                    'Erstelle Liste von Artikeln mit letzten Preisänderungen
                    Dim MArtikelArrayList As New ArrayList
                    ' Same call and arguments as the second list of the first block, repeated
                    ' after the order import. Each article it returns is sent again in every run,
                    ' with another 2 s per article.
                    MArtikelArrayList = clAllgemein.kShopArtikelArrayList(dbString, MInterfaceConfig(0)(2), cKShop)
                    Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), MArtikelArrayList.Count.ToString & " Artikel für 2. Abgleich gelesen")
                    For i As Integer = 0 To MArtikelArrayList.Count - 1
                        If AutoWorker.CancellationPending = True Then
                            e.Cancel = True
                            Exit Sub
                        End If
                        'Übergabe der Daten an Artikelupload
                        If clArticleMiddleware.SendArticleFull(dbString, cERPSystem, cSchnittstelle, cName, cBranch, MArtikelArrayList(i)(0), "Worker") = True Then
                            Invoke(New d_AbgleichSchreiben(AddressOf AbgleichSchreiben), "Artikel mit IntId: " & MArtikelArrayList(i)(8) & " wird hochgeladen")
                        Else
                            Invoke(New d_FehlerMeldungSchreiben(AddressOf FehlerMeldungSchreiben), "Artikel : " & MArtikelArrayList(i)(8) & " konnte nicht hochgeladen werden")
                        End If
                        System.Threading.Thread.Sleep(2000)
                    Next
                End If
            End If
        Next
        ' A stop request that no loop reached still ends the run as cancelled.
        If AutoWorker.CancellationPending = True Then e.Cancel = True
    End Sub
    Private Sub cmdStop_Click(sender As Object, e As EventArgs) Handles cmdStop.Click
        ' CancelAsync only sets CancellationPending. The worker stops at its next check, which can
        ' come after a running middleware call and up to 2 s of sleep, and RunWorkerCompleted then
        ' resets the buttons.
        If AutoWorker.IsBusy = True Then
            AutoWorker.CancelAsync()
        Else
            ' Between runs only the timer is active, so stopping it ends the schedule and the UI
            ' is reset here directly.
            WorkerTimer.Stop()
            AbgleichSchreiben("Worker beendet." + Chr(13) + Chr(10) + Chr(13) + Chr(10))
            cmdStop.Enabled = False
            cmdStart.Enabled = True
            lblStatus.Text = "Beendet"
        End If
    End Sub
End Class
