''' <summary>
''' Writes log entries and order rows into SQL tables and changes supplier order status by building
''' each SQL statement as text and passing it, with the connection string, to pelmeRa helpers. Every
''' text value goes through SqlText before it is placed between single quotes. SetOrderTableERP
''' inserts an order or refreshes its status flags, while UpdateOrderTableERP only refreshes them.
''' Both, like ChangeStatusOrderERP, act only when ERPSystem is exactly "JTL" and do nothing for any
''' other value.
''' </summary>
Module modDbLogging
    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal, e.g. O'Brien
    ''' becomes O''Brien.
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Function dbLogging(dbString As String, Vorgang As String, Status As String, VorgangID As String, Optional Message As String = "")
        ' The timestamp is local time in the sortable "s" form (date, "T", then time to the
        ' second) with no time zone. An omitted Message is stored as an empty string.
        pelmeRa.Basis.dbUpdate(dbString, "INSERT INTO dbo.SYLADOR_tLogging (cVorgang, cStatus, cVorgangID, cMessage, dErstellt) VALUES ('" & SqlText(Vorgang) & "', '" & SqlText(Status) & "', '" & SqlText(VorgangID) & "', '" & SqlText(Message) & "', '" & DateTime.Now.ToString("s") & "')")
    End Function

    Public Function SetOrderTableERP(dbString As String, ERPSystem As String, kShop As Integer, cSchnittstelle As String, cWawiBestellung As String, cMarktplatzBestellung As String, dOrderDate As Date, fSummeBrutto As Decimal, cArt As String, bBezahlt As String, cStatus As String, bStorno As String, bErledigt As String, bStatistik As String, cKdNrMarktplatz As String, bTracking As String)

        Select Case ERPSystem
            Case "JTL"
                Dim cVorhanden As String
                ' Looks for an existing row by interface, ERP order number and cArt together. The
                ' marketplace order number is not part of this key.
                cVorhanden = pelmeRa.Basis.dbAbfrageEinfach(dbString, "SELECT COUNT(*) FROM dbo.SYLADOR_tBestellung WHERE cSchnittstelle = '" & SqlText(cSchnittstelle) & "' AND cWawiBestellung = '" & SqlText(cWawiBestellung) & "' AND cArt = '" & SqlText(cArt) & "'")

                ' CDbl throws if the helper returns text that is not a number. A count of 0 leads
                ' to an insert, and anything higher leads to an update.
                If CDbl(cVorhanden) < 1 Then
                    ' The decimal is turned into text in the current culture, so a comma separator
                    ' becomes a point for SQL, e.g. 19,99 becomes 19.99. The date goes in ISO 8601.
                    Dim sql As String = "INSERT INTO dbo.SYLADOR_tBestellung (kShop, cSchnittstelle, cWawiBestellung, cMarktplatzBestellung, dOrderDate, fSummeBrutto, cArt, bBezahlt, cStatus, bStorno, bErledigt, bStatistik, cKdNrMarktplatz, bTracking) VALUES ('" & kShop & "', '" & SqlText(cSchnittstelle) & "', '" & SqlText(cWawiBestellung) & "', '" & SqlText(cMarktplatzBestellung) & "', '" & dOrderDate.ToString("s") & "', '" & Replace(fSummeBrutto, ",", ".") & "', '" & SqlText(cArt) & "', '" & SqlText(bBezahlt) & "', '" & SqlText(cStatus) & "', '" & SqlText(bStorno) & "', '" & SqlText(bErledigt) & "', '" & SqlText(bStatistik) & "', '" & SqlText(cKdNrMarktplatz) & "', '" & SqlText(bTracking) & "')"
                    pelmeRa.Basis.dbUpdate(dbString, sql)
                Else
                    ' Only the six status fields are refreshed. The shop, marketplace order
                    ' number, date, gross sum and customer number keep the values from the first
                    ' insert.
                    Dim sql As String = "UPDATE dbo.SYLADOR_tBestellung SET
                                                 bBezahlt = '" & SqlText(bBezahlt) & "', cStatus = '" & SqlText(cStatus) & "', bStorno = '" & SqlText(bStorno) & "', bErledigt = '" & SqlText(bErledigt) & "', bStatistik = '" & SqlText(bStatistik) & "', bTracking = '" & SqlText(bTracking) & "'
                                                 WHERE cSchnittstelle = '" & SqlText(cSchnittstelle) & "' AND cWawiBestellung = '" & SqlText(cWawiBestellung) & "' AND cArt = '" & SqlText(cArt) & "'"
                    pelmeRa.Basis.dbUpdate(dbString, sql)


                End If
        End Select

    End Function

    ''' <summary>
    ''' Unlike SetOrderTableERP, this never inserts. If no row matches all four key values, nothing
    ''' changes. kShop, dOrderDate, fSummeBrutto and cKdNrMarktplatz are accepted but not used.
    ''' </summary>
    Public Function UpdateOrderTableERP(dbString As String, ERPSystem As String, kShop As Integer, cSchnittstelle As String, cWawiBestellung As String, cMarktplatzBestellung As String, dOrderDate As Date, fSummeBrutto As Decimal, cArt As String, bBezahlt As String, cStatus As String, bStorno As String, bErledigt As String, bStatistik As String, cKdNrMarktplatz As String, bTracking As String)
        Select Case ERPSystem
            Case "JTL"
                pelmeRa.Basis.dbUpdate(dbString, "UPDATE dbo.SYLADOR_tBestellung SET
                                                 bBezahlt = '" & SqlText(bBezahlt) & "', cStatus = '" & SqlText(cStatus) & "', bStorno = '" & SqlText(bStorno) & "', bErledigt = '" & SqlText(bErledigt) & "', bStatistik = '" & SqlText(bStatistik) & "', bTracking = '" & SqlText(bTracking) & "'
                                                 WHERE cSchnittstelle = '" & SqlText(cSchnittstelle) & "' AND cWawiBestellung = '" & SqlText(cWawiBestellung) & "' AND cMarktplatzBestellung = '" & SqlText(cMarktplatzBestellung) & "' AND cArt = '" & SqlText(cArt) & "'")
        End Select
    End Function

    Public Function ChangeStatusOrderERP(dbString As String, ERPSystem As String, cStatus As String, OrderID As String)
        Select Case ERPSystem
            Case "JTL"

                ' Maps the status text to a number. "In Bearbeitung" gives 650 and "Abgeschlossen"
                ' gives 700. Any other text, including an empty string, keeps 600.
                Dim iStatus As Integer = 600
                If cStatus = "In Bearbeitung" Then
                    iStatus = 650
                ElseIf cStatus = "Abgeschlossen" Then
                    iStatus = 700
                End If

                ' Convert.ToInt32 throws a FormatException for an OrderID that is not a whole
                ' number.
                pelmeRa.JTL.spLieferantenBestellungStatusAendern(dbString, Convert.ToInt32(OrderID), iStatus)
        End Select
    End Function

End Module
