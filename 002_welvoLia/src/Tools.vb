''' <summary>
''' Shared helpers for text repair, FTP transfer, shipping-data import, address splitting and VAT
''' conversion.
''' </summary>
Public Class Tools

#Region "String"
    ''' <summary>
    ''' Replaces the line-break sequence with a space and turns UTF-8 umlauts that were read as
    ''' single-byte text back into real characters.
    ''' </summary>
    Public Shared Function stringConvertierer(text As String)

        'Neue Zeile
        Dim Suchmuster As String = "\n\r"
        Dim Ersatz As String = " " 'Hier kann auch egal was rein
        ' "\n\r" matches only a line feed followed by a carriage return, so a Windows CRLF
        ' ("\r\n") or a lone "\n" is left unchanged.
        Dim re As New System.Text.RegularExpressions.Regex(Suchmuster) 'Suchmuster setzen"
        text = re.Replace(text, Ersatz)

#Region "String AE"
        'Ä
        Dim t2 As String = "Ã„"
        Dim s2 As String = "Ä"
        ' The search texts contain no regex metacharacters, so each pattern matches literally.
        ' None of the replacements contains "Ã", so the order of the steps does not change the
        ' result.
        Dim h2 As New System.Text.RegularExpressions.Regex(t2) 'Suchmuster setzen"
        text = h2.Replace(text, s2)
#End Region

#Region "String OE"
        'Ö
        Dim t3 As String = "Ã–"
        Dim s3 As String = "Ö"
        Dim h3 As New System.Text.RegularExpressions.Regex(t3) 'Suchmuster setzen"
        text = h3.Replace(text, s3)
#End Region

#Region "String UE"
        'Ü 
        Dim t4 As String = "Ãœ"
        Dim s4 As String = "Ü"
        Dim h4 As New System.Text.RegularExpressions.Regex(t4) 'Suchmuster setzen"
        text = h4.Replace(text, s4)
#End Region

#Region "String ae"
        'ä
        Dim t5 As String = "Ã¤"
        Dim s5 As String = "ä"
        Dim h5 As New System.Text.RegularExpressions.Regex(t5) 'Suchmuster setzen"
        text = h5.Replace(text, s5)
#End Region

#Region "String oe"
        'ö
        Dim t6 As String = "Ã¶"
        Dim s6 As String = "ö"
        Dim h6 As New System.Text.RegularExpressions.Regex(t6) 'Suchmuster setzen"
        text = h6.Replace(text, s6)
#End Region

#Region "String ue"
        'ü
        Dim t7 As String = "Ã¼"
        Dim s7 As String = "ü"
        Dim h7 As New System.Text.RegularExpressions.Regex(t7) 'Suchmuster setzen"
        text = h7.Replace(text, s7)
#End Region

#Region "String ss"
        'ß
        Dim t8 As String = "ÃŸ"
        Dim s8 As String = "ß"
        Dim h8 As New System.Text.RegularExpressions.Regex(t8) 'Suchmuster setzen"
        text = h8.Replace(text, s8)
#End Region

        Return text
    End Function
#End Region

#Region "FTP-Files: Bestellexport"

    ''' <summary>
    ''' WIRD NICHT GENUTZT
    ''' </summary>
    ''' <param name="Plattform"></param>
    ''' <returns></returns>
    Public Shared Function ftpBestellungDownload(Plattform As String)

        Dim Schnittstelle As Array = pelmeRa.Schnittstellen.SchnittstellenLaden(dbString, "talravan")

        Dim ftpClient = New FluentFTP.FtpClient(Schnittstelle(12)) 'Server

        ' The stored value at index 11 passes through solroTec.Basis.Verschluessel before it is
        ' used as the password.
        ftpClient.Credentials = New System.Net.NetworkCredential(Schnittstelle(10), solroTec.Basis.Verschluessel(Schnittstelle(11), "<ENCRYPTION_KEY>")) 'User/Kennwort
        ftpClient.Connect()

        Dim nDateien As Integer = 0

        Dim ftpListing = ftpClient.GetListing(Schnittstelle(14)) 'Verzeichnis

        'Orders downloaden
        For Each item In ftpListing
            'Orders herausfiltern
            If item.Name.Contains("Orders") Then
                Dim cZiel As String = ZielImOrdner(Application.StartupPath & "\Downloads\", item.Name)
                ' Names that would resolve outside the Downloads folder are skipped rather than
                ' written.
                If cZiel Is Nothing Then
                    Continue For
                End If
                ftpClient.DownloadFile(cZiel, item.FullName)
                ' The file is deleted only after the download call returns, so a download that
                ' throws leaves it on the server for the next run.
                ftpClient.DeleteFile(item.FullName)
                nDateien = nDateien + 1
            End If
        Next
        ftpClient.Disconnect()
        ' Returns the number of files fetched and removed.
        Return nDateien
    End Function
#End Region

#Region "FTP-Files: Standard"

    ''' <summary>
    ''' Returns True only when the connection succeeds and the directory exists. Any exception
    ''' counts as False.
    ''' </summary>
    Public Shared Function FTPtest(Server As String, User As String, Kennwort As String, Verzeichnis As String) As Boolean
        Dim ftpClient = New FluentFTP.FtpClient(Server)
        ftpClient.Credentials = New System.Net.NetworkCredential(User, Kennwort)

        With ftpClient
            Try
                .Connect()
                If Not .DirectoryExists(Verzeichnis) Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End With

        Return True
    End Function
    Public Shared Function FTPUpload(Server As String, User As String, Kennwort As String, VerzeichnisDateiname As String, Datei As String) As Boolean
        Dim ftpClient = New FluentFTP.FtpClient(Server)
        ftpClient.Credentials = New System.Net.NetworkCredential(User, Kennwort)

        With ftpClient
            Try
                .Connect()
                .UploadFile(Datei, VerzeichnisDateiname, existsMode:=FluentFTP.FtpRemoteExists.Overwrite)

                ' Success is judged by the file being present on the server after the
                ' overwrite-mode upload, not by the upload result.
                If .FileExists(VerzeichnisDateiname) Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                Return False
            End Try
        End With
    End Function
    ''' <summary>
    ''' Datei is the local target and VerzeichnisDateiname the remote path, the reverse of what the
    ''' names suggest.
    ''' </summary>
    Public Shared Function FTPDownload(Server As String, User As String, Kennwort As String, VerzeichnisDateiname As String, Datei As String) As Boolean
        Dim ftpClient = New FluentFTP.FtpClient(Server)
        ftpClient.Credentials = New System.Net.NetworkCredential(User, Kennwort)

        With ftpClient
            Try
                .Connect()
                .DownloadFile(Datei, VerzeichnisDateiname)
                .Disconnect()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End With

    End Function
    Public Shared Function FTPMultiDownloader(Server As String, User As String, Kennwort As String, Verzeichnisname As String, Datei As String) As Boolean
        Dim ftpClient = New FluentFTP.FtpClient(Server)
        ftpClient.Credentials = New System.Net.NetworkCredential(User, Kennwort)

        With ftpClient
            Try
                .Connect()

                Dim ftpListing = .GetListing(Verzeichnisname)

                For Each item In ftpListing
                    ' Today's date comes from the local clock. Every match is written to the same
                    ' local path Datei.
                    If item.Name.Contains(DateTime.Now.ToString("yyyy-MM-dd")) = True Then

                        .DownloadFile(Datei, item.FullName)

                    End If
                Next
                .Disconnect()
                ' Returns True even when no file matched.
                Return True
            Catch ex As Exception
                Return False
            End Try
        End With
    End Function
#End Region

#Region "FTP-Files: Tracking"
    ''' <summary>
    ''' Books one shipping record, with tracking ID and date, for the document Beleg through
    ''' JTL-Wawi's shipping-data import.
    ''' </summary>
    Public Shared Function JTLVersenden(dbServer As String, dbName As String, dbUser As String, dbPasswort As String, kUser As String, Beleg As String, VersandDatum As Date, TrackingID As String, VersandInfo As String)

        Dim Extern As New JTLwawiExtern.CJTLwawiExtern
        Dim versandImporter As JTLwawiExtern.VersanddatenImport.VersanddatenImporter = Extern.VersanddatenImporter(
                dbServer, dbName,
                dbUser,
                dbPasswort,
                kUser)

        versandImporter.Add(Beleg, VersandDatum, TrackingID, VersandInfo)
        versandImporter.Apply()

    End Function
    ''' <summary>
    ''' Plattform is ignored. Every file in /FTP_out/tracking is downloaded and then deleted from
    ''' the server, and the count is returned.
    ''' </summary>
    Public Shared Function ftpTrackingDownload(Plattform As String)

        Dim Schnittstelle As Array = pelmeRa.Schnittstellen.SchnittstellenLaden(dbString, "TDEU-Halle")

        Dim ftpClient = New FluentFTP.FtpClient(Schnittstelle(12)) 'Server

        ftpClient.Credentials = New System.Net.NetworkCredential(Schnittstelle(10), solroTec.Basis.Verschluessel(Schnittstelle(11), "<ENCRYPTION_KEY>")) 'User/Kennwort
        ftpClient.Connect()

        Dim nDateien As Integer = 0

        Dim ftpListing = ftpClient.GetListing("/FTP_out/tracking") 'Verzeichnis

        'Orders downloaden
        For Each item In ftpListing
            Dim cZiel As String = ZielImOrdner(Application.StartupPath & "\Downloads\TDEU\Import\tracking\", item.Name)
            If cZiel Is Nothing Then
                Continue For
            End If
            ftpClient.DownloadFile(cZiel, item.FullName)
            ftpClient.DeleteFile(item.FullName)
            nDateien = nDateien + 1
        Next
        ftpClient.Disconnect()
        Return nDateien
    End Function

    ''' <summary>
    ''' Returns the full target path only if it lies inside Ordner, otherwise Nothing. For example,
    ''' "..\x.csv" resolves outside the folder and is refused. Invalid names that make GetFullPath
    ''' throw also give Nothing.
    ''' </summary>
    Private Shared Function ZielImOrdner(Ordner As String, Name As String) As String
        Try
            ' The trailing separator stops a sibling folder like "Downloads2" from passing the
            ' prefix check for "Downloads".
            Dim cBasis As String = System.IO.Path.GetFullPath(Ordner).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim cZiel As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(cBasis, Name))
            If Not cZiel.StartsWith(cBasis, StringComparison.OrdinalIgnoreCase) Then
                Return Nothing
            End If
            Return cZiel
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Splitfunktionen"
    ''' <summary>
    ''' Gibt die letzte Nummer einer Adresse wieder.
    ''' </summary>
    ''' <param name="Adress">ganze Adresse plus Hausnummer</param>
    ''' <returns>Hausnummer zurück. Default EMPTY.</returns>
    Public Shared Function SplitHousenumberAndStreet(Adress As String)
        ' Takes digits at the end of the text, optionally followed by a space or hyphen and word
        ' characters. "Hauptstraße 12a" gives "12a", "Weg 5-7" gives "5-7", and "Am Markt" gives
        ' an empty text.
        Dim pattern As String = "\d+(\s|-)?\w*$"
        Return System.Text.RegularExpressions.Regex.Match(Adress, pattern).Value
    End Function
#End Region

#Region "Konvertierung"
    ''' <summary>
    ''' Berechnet die Bruttozahl aus der Nettozahl und liefert die Bruttozahl als Kommazahl
    ''' </summary>
    ''' <param name="Netto">Kommazahl in Textform mit Punkt als Trennzeichen</param>
    ''' <param name="MwSt">Textform</param>
    ''' <returns>Bruttozahl als Dezimalzahl</returns>
    Public Shared Function Netto2BruttoCalc(Netto As String, MwSt As String)
        ' Strings in float umwandeln
        Dim NettoFloat As Decimal = Convert.ToDecimal(Replace(Netto, ",", "."), Globalization.CultureInfo.InvariantCulture)
        ' The VAT rate must be a whole-number text. "7.5" throws a FormatException. Netto is
        ' parsed with a point as the decimal separator, so a number passed in any culture fits.
        Dim MwstInt As Integer = Convert.ToInt32(MwSt)
        ' For 19 the divisor is 19 / 100 + 1 = 1.19.
        Dim div As Decimal
        ' Netto Float durch die Formel /100*Mwst+1=Divisor
        div = MwstInt / 100 + 1
        ' Berechnung Bruttofloat
        Dim Brutto As Decimal = NettoFloat * div
        ' Auf den zweiten Platz genau runden
        Brutto = Math.Round(Brutto, 2)
        ' Als Zahl zurückgeben
        Return Brutto
    End Function

    ''' <summary>
    ''' Berechnet die Nettozahl aus der Bruttozahl und liefert die Nettozahl als Kommazahl
    ''' </summary>
    ''' <param name="Brutto">Kommazahl in Textform mit Punkt als Trennzeichen</param>
    ''' <param name="MwSt">Textform</param>
    ''' <returns>Nettozahl mit 2 Nachkommastellen</returns>
    Public Shared Function Brutto2NettoCalc(Brutto As String, MwSt As String)
        ' Strings in float umwandeln
        Dim BruttoFloat As Decimal = Convert.ToDecimal(Replace(Brutto, ",", "."), Globalization.CultureInfo.InvariantCulture)
        ' As in Netto2BruttoCalc, the rate must be a whole number and Brutto is parsed with a
        ' point as the decimal separator.
        Dim MwstInt As Integer = Convert.ToInt32(MwSt)
        Dim div As Decimal
        ' Netto Float durch die Formel /100*Mwst+1=Divisor
        div = MwstInt / 100 + 1
        ' Berechnung Nettofloat
        Dim Netto As Decimal = BruttoFloat / div
        ' Auf den zweiten Platz genau runden
        Netto = Math.Round(Netto, 2)
        ' Als Zahl zurückgeben
        Return Netto
    End Function
#End Region
End Class
