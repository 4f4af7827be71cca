Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The start: connection settings into Variablen and welvoLia.Basis, the database
        ''' migration, then the main window. "Abbrechen" in DBUpdate ends the program.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            ' The connection string is built once from the saved settings and copied into
            ' Variablen and welvoLia.Basis, so that code reading either one uses the same
            ' database.
            Dim verbindung As New System.Data.SqlClient.SqlConnectionStringBuilder With {
                .DataSource = My.Settings.DatenbankServer,
                .InitialCatalog = My.Settings.Datenbank,
                .UserID = My.Settings.DatenbankBenutzer,
                .Password = My.Settings.DatenbankPasswort}
            Variablen.DatenbankString = verbindung.ConnectionString
            Variablen.dbString = verbindung.ConnectionString
            welvoLia.Basis.dbString = verbindung.ConnectionString
            ' welvoLia.Basis also keeps the separate parts, because ConnectorAufruf takes server,
            ' database, user and password one by one.
            welvoLia.Basis.dbServer = My.Settings.DatenbankServer
            welvoLia.Basis.dbName = My.Settings.Datenbank
            welvoLia.Basis.dbUser = My.Settings.DatenbankBenutzer
            welvoLia.Basis.dbPasswort = My.Settings.DatenbankPasswort
            welvoLia.Basis.ERPSystem = "JTL"
            ' The Wawi version is read before the migration runs, and Variablen.WawiVers copies
            ' it.
            welvoLia.Basis.ERPVersion = pelmeRa.JTL.getJTLdbVersion(verbindung.ConnectionString)
            Variablen.WawiVers = welvoLia.Basis.ERPVersion

            Dim abgebrochen As Boolean = False
            Dim update As New DBUpdate()
            ' The flag is set only when DBUpdate closes through Application.Exit. A close by the
            ' user or by code leaves it False, and the start goes on.
            AddHandler update.FormClosing, Sub(sender, e) abgebrochen = (e.CloseReason = System.Windows.Forms.CloseReason.ApplicationExitCall)
            update.ShowDialog()
            ' End stops the process at once, before any main form is set.
            If abgebrochen Then End

            Me.MainForm = New Hauptfenster()
        End Sub

    End Class

End Namespace
