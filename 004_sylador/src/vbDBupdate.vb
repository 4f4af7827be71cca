' Brings a SQL Server schema up to date when the program starts. On Load the form reads the stored
' version string from dbo.SYLADOR_version, compares it with Variablen.verBRA, and if they differ
' calls the DBUpdaten step that follows that stored version. Each step then calls the next one, so
' a single call runs every remaining step through V11 in one chain. The stored version string is
' the only state carried between starts, and each step writes its new value after its schema
' statements. A version with no matching branch closes the form without migrating, and the Cancel
' button ends the application.
Imports pelmeRa.Basis
Imports System.Data.SqlClient
Partial Public Class DBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created together with the form, so the DBUpdaten field cn keeps the value
    ''' Variablen.DatenbankString had at that moment. V8 to V11 read Variablen.DatenbankString again
    ''' when they run.
    ''' </summary>
    Public _DB As New DBUpdaten
    ''' <summary>
    ''' Set in DBUpdate_Load to the stored schema version. Each ElseIf below matches one exact
    ''' string, so any other form of a value, such as one with a trailing space, falls to the Else
    ''' branch.
    ''' </summary>
    Public version As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The whole migration chain runs inside this handler before it returns, and every path through
    ''' it ends in Me.Close.
    ''' </summary>
    Private Sub DBUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim cn As String = Variablen.DatenbankString

        ' Returns no row when dbo.SYLADOR_version does not exist yet. The empty string branch below
        ' handles that case as a fresh database.
        version = pelmeRa.Basis.dbAbfrageEinfach(Variablen.DatenbankString, "IF OBJECT_ID(N'dbo.SYLADOR_version','U') IS NOT NULL SELECT version FROM dbo.SYLADOR_version")

        If Variablen.verBRA = version Then
            Me.Close()
        Else
            ' A fresh database runs V1 and, through the chain, every later step.
            If version = "" Then
                _DB.V1()
            ElseIf version = "0.2.3" Then
                _DB.V2()
            ElseIf version = "0.2.5" Then
                _DB.V3()
            ElseIf version = "0.2.6" Then
                _DB.V4()
            ElseIf version = "0.2.7" Then
                _DB.V5()
            ElseIf version = "0.3.0" Then
                _DB.V6()
            ElseIf version = "0.3.1" Then
                _DB.V7()
            ElseIf version = "0.3.2" Then
                _DB.V8()
            ElseIf version = "0.3.3" Then
                _DB.V9()

            ElseIf version = "0.3.4" Then
                _DB.V10()
            ElseIf version = "1.1.0.2" Then
                _DB.V11()
            Else
                Me.Close()
            End If

            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Ends the whole application, not only this form, so nothing after this dialog runs.
    ''' </summary>
    Private Sub cmdAbbruch_Click(sender As Object, e As EventArgs) Handles cmdAbbruch.Click
        Application.Exit()
    End Sub
End Class

''' <summary>
''' Migration steps V1 to V11. Each step runs its statements without a transaction, writes the next
''' version string, then calls the next step. If a statement fails, the earlier statements of that
''' step stay applied while the stored version is still the old one. The next start then runs that
''' step again from its beginning.
''' </summary>
Public Class DBUpdaten
    Public cn As String = Variablen.DatenbankString
    Sub New()

    End Sub
    ''' <summary>
    ''' Creates the version table and seeds it with '0.2.3', the first value that Load maps to V2.
    ''' Both commands share one open connection.
    ''' </summary>
    Public Sub V1()
        Using Connection = New SqlConnection(cn)
            Connection.Open()

            ' Only the CREATE is guarded. The INSERT below adds a row every time. Later UPDATEs
            ' have no WHERE, so they rely on SYLADOR_version holding a single row.
            Dim sql As String = "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_version]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_version](" + " version varchar(64) not null" + ") END"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()

            Dim sql1 As String = "INSERT INTO dbo.SYLADOR_version (version) VALUES ('0.2.3')"
            Dim Command1 As SqlCommand = New SqlCommand(sql1, Connection)
            Command1.ExecuteNonQuery()
        End Using
        ' Each step calls the next only after its Using block, so its connection is disposed
        ' before the next step opens one. Calls nest, with V1 reaching V11 ten calls deep.
        V2()
    End Sub
    Public Sub V2()
        Using Connection = New SqlConnection(cn)
            Connection.Open()
            ' Creates the interface table with a required name column and nullable columns var1 to
            ' var21, all varchar(250). V3 extends it and V4 and V6 fill it by these column names.
            Dim sql As String = "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_schnittstellen]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_schnittstellen]( name varchar(250) not null, var1 varchar(250) NULL, var2 varchar(250) NULL, var3 varchar(250) NULL, var4 varchar(250) NULL, var5 varchar(250) NULL, var6 varchar(250) NULL, var7 varchar(250) NULL, var8 varchar(250) NULL, var9 varchar(250) NULL, var10 varchar(250) NULL, var11 varchar(250) NULL, var12 varchar(250) NULL, var13 varchar(250) NULL, var14 varchar(250) NULL, var15 varchar(250) NULL, var16 varchar(250) NULL, var17 varchar(250) NULL, var18 varchar(250) NULL, var19 varchar(250) NULL, var20 varchar(250) NULL, var21 varchar(250) NULL) END"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()

            ' SYLADOR_lics lives only until V7 drops it.
            Dim sql1 As String = "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_lics]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_lics]( hwid varchar(250) NULL, schnittstelle varchar(250) NULL, schluessel varchar(250) NULL) END"
            Dim Command1 As SqlCommand = New SqlCommand(sql1, Connection)
            Command1.ExecuteNonQuery()

            ' The version is written only after both CREATEs. If one fails, '0.2.3' stays stored
            ' and V2 runs again on the next start, where the IF NOT EXISTS guards skip any table
            ' already made.
            Dim sql2 As String = "UPDATE dbo.SYLADOR_version SET version='0.2.5'"
            Dim Command2 As SqlCommand = New SqlCommand(sql2, Connection)
            Command2.ExecuteNonQuery()
        End Using
        V3()
    End Sub
    Public Sub V3()
        Using Connection = New SqlConnection(cn)
            Connection.Open()
            ' The ALTER has no existence guard, so it needs var22 to var42 to be absent. SQL
            ' Server rejects it if any of those columns already exists.
            Dim sql As String = "ALTER TABLE dbo.SYLADOR_schnittstellen ADD var22 varchar(250) NULL, var23 varchar(250) NULL, var24 varchar(250) NULL, var25 varchar(250) NULL, var26 varchar(250) NULL, var27 varchar(250) NULL, var28 varchar(250) NULL, var29 varchar(250) NULL, var30 varchar(250) NULL, var31 varchar(250) NULL, var32 varchar(250) NULL, var33 varchar(250) NULL, var34 varchar(250) NULL, var35 varchar(250) NULL, var36 varchar(250) NULL, var37 varchar(250) NULL, var38 varchar(250) NULL, var39 varchar(250) NULL, var40 varchar(250) NULL, var41 varchar(250) NULL, var42 varchar(250) NULL"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()

            Dim sql1 As String = "UPDATE dbo.SYLADOR_version SET version='0.2.6'"
            Dim Command1 As SqlCommand = New SqlCommand(sql1, Connection)
            Command1.ExecuteNonQuery()
        End Using
        V4()
    End Sub
    Public Sub V4()
        Using Connection = New SqlConnection(cn)
            Connection.Open()
            ' Adds one 'duo-spiel' row. var1 to var21 get the listed texts, var22 to var27 get
            ' empty strings, and var28 to var42 stay NULL. The INSERT is unguarded, so each run of
            ' V4 adds another row.
            Dim sql As String = "INSERT INTO SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6, var7, var8, var9, var10, var11, var12, var13, var14, var15, var16, var17, var18, var19, var20, var21, var22, var23, var24, var25, var26, var27) VALUES ('duo-spiel', '0', 'username', 'passwort', 'adresse', 'bitte wählen', '1', 'bitte wählen', 'bitte wählen', '1', 'username', 'kennwort', 'adresse', 'verzeichnis', 'bitte wählen', 'bitte wählen', 'bitte wählen', 'bitte wählen', 'bitte wählen', 'bitte wählen', 'bitte wählen', 'bitte wählen', '', '', '', '', '', '')"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()

            Dim sql1 As String = "UPDATE dbo.SYLADOR_version SET version='0.2.7'"
            Dim Command1 As SqlCommand = New SqlCommand(sql1, Connection)
            Command1.ExecuteNonQuery()

        End Using
        V5()
    End Sub
    Public Sub V5()
        Using Connection = New SqlConnection(cn)
            Connection.Open()
            ' V5 changes no schema. It only moves the stored version from '0.2.7' to '0.3.0', so
            ' the dispatch in Load has a step for each stored value.
            Dim sql As String = "UPDATE dbo.SYLADOR_version SET version='0.3.0'"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()
        End Using
        V6()
    End Sub
    Public Sub V6()
        Using Connection = New SqlConnection(cn)
            Connection.Open()
            ' Adds one 'intrastat' row that fills var1 to var6 and leaves every other var column
            ' NULL. Like V4, each run adds a row.
            Dim sql As String = "INSERT INTO SYLADOR_schnittstellen (name, var1, var2, var3, var4, var5, var6) VALUES ('intrastat', 'Bitte Wählen', '12345678901', '123', 'Bitte Wählen', '00', 'Bitte Wählen')"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()

            Dim sql1 As String = "UPDATE dbo.SYLADOR_version SET version='0.3.1'"
            Dim Command1 As SqlCommand = New SqlCommand(sql1, Connection)
            Command1.ExecuteNonQuery()
        End Using
        V7()
    End Sub
    Public Sub V7()
        Using Connection = New SqlConnection(cn)
            Connection.Open()
            ' There is no IF EXISTS, so this requires SYLADOR_lics, created in V2, to still exist.
            Dim sql As String = "DROP TABLE SYLADOR_lics"
            Dim Command As SqlCommand = New SqlCommand(sql, Connection)
            Command.ExecuteNonQuery()

            ' SYLADOR_api starts with two required columns. V11 later adds dLetzterCheck and
            ' nPruefungen to it.
            Dim sql1 As String = "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_api]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_api]( email varchar(250) not null, apikey varchar(250) not null) END"
            Dim Command1 As SqlCommand = New SqlCommand(sql1, Connection)
            Command1.ExecuteNonQuery()

            Dim sql2 As String = "UPDATE dbo.SYLADOR_version SET version='0.3.2'"
            Dim Command2 As SqlCommand = New SqlCommand(sql2, Connection)
            Command2.ExecuteNonQuery()
        End Using
        V8()
    End Sub
    Public Sub V8()
        ' From here on each statement goes through pelmeRa.Basis.dbUpdate, and this code opens no
        ' connection of its own. The export table gets an identity key, and each query is stored
        ' in a text column.
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_tDatenbankexporte]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_tDatenbankexporte]( kDatenbankexport int IDENTITY PRIMARY KEY NOT NULL, cName varchar(250) not null, cAbfrage text not null) END")
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "UPDATE dbo.SYLADOR_version SET version='0.3.3'")
        V9()
    End Sub
    Public Sub V9()
        ' Creates the order and article tables. Their flags (bBezahlt, bStorno, bErledigt,
        ' bStatistik, bTracking) are varchar(1) NOT NULL, so inserts must supply a one-character
        ' value. V11 adds two hash columns to SYLADOR_tArtikel.
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_tBestellung]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_tBestellung]( 
            kID int IDENTITY PRIMARY KEY NOT NULL, 
            kShop int NOT NULL, 
            cSchnittstelle varchar(250) not null, 
            cWawiBestellung varchar(250) NOT NULL, 
            cMarktplatzBestellung varchar(250) NOT NULL, 
            dOrderDate DATE NULL,
            fSummeBrutto Decimal(15,2) NULL,
            cArt varchar(10) NOT NULL,
            bBezahlt varchar(1) NOT NULL,
            cStatus varchar(25) NOT NULL,
            bStorno varchar(1) NOT NULL,
            bErledigt varchar(1) NOT NULL,
            bStatistik varchar(1) NOT NULL,
            cKdNrMarktplatz varchar(250) NULL, 
            bTracking varchar(1) NOT NULL
            ) END")
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_tArtikel]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_tArtikel]( 
            kID int IDENTITY PRIMARY KEY NOT NULL, 
            kWawiArtikel int NOT NULL, 
            kStücklisteID int NULL, 
            cArtNr varchar(250) NOT NULL, 
            cEAN varchar(250) NULL, 
            cMarktplatzArtNr varchar(250) NOT NULL, 
            kShop int NOT NULL,
            cType varchar(250) NOT NULL, 
            cAction varchar(250) NOT NULL, 
            cStatus varchar(250) NOT NULL, 
            cError varchar(250) NULL, 
            cErrorMessage text NULL, 
            dLastCheck DATETIME NULL,
            dLatestNextCheck DATETIME NULL,
            kBestand nvarchar(250) NULL,
            fMarktplatzPreis Decimal(15,2) NULL,
            dLetzterUpload DATETIME NULL,
            cCondition varchar(100) Not NULL
            ) END")
        ' Written after both CREATEs, so a failure in either leaves '0.3.3' stored and V9 runs
        ' again.
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "UPDATE dbo.SYLADOR_version SET version='0.3.4'")
        V10()
    End Sub
    Public Sub V10()
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "UPDATE dbo.SYLADOR_version SET version='1.1.0.2'")
        V11()
    End Sub
    ''' <summary>
    ''' V11 ends the chain, so no step is called after it.
    ''' </summary>
    Public Sub V11()
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_tAbgleichConfig]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_tAbgleichConfig]( 
            cSchnittstelle varchar(250) NOT NULL, 
            cArtikelKomplettTime varchar(250) NULL, 
            cArtikelKomplettMenge varchar(250) NULL, 
            cArtikelUpdateTime varchar(250) NULL, 
            cArtikelUpdateMenge varchar(250) NULL, 
            cSchnittstelleName varchar(250) NULL, 
            cToken varchar(max) NULL, 
            dTokenAblauf DATETIME NULL,
            dLastImport DATETIME NULL
            ) END")
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYLADOR_tLogging]') AND type in (N'U')) BEGIN CREATE TABLE [dbo].[SYLADOR_tLogging]( 
            kID int IDENTITY PRIMARY KEY NOT NULL, 
            cVorgang varchar(250) NOT NULL, 
            cStatus varchar(250) NULL, 
            cVorgangID varchar(250) NULL, 
            cMessage text NULL, 
            dErstellt DATETIME NULL
            ) END")
        ' Both ALTERs are unguarded, so each needs its new columns to be absent from SYLADOR_api
        ' and SYLADOR_tArtikel.
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "ALTER TABLE dbo.SYLADOR_api ADD dLetzterCheck DATETIME NULL, nPruefungen int NULL")
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "ALTER TABLE dbo.SYLADOR_tArtikel ADD cProductHash varchar(250) NULL, cArtikelnummerHash varchar(250) NULL")
        pelmeRa.Basis.dbUpdate(Variablen.DatenbankString, "UPDATE dbo.SYLADOR_version SET version='1.1.0.3'")
    End Sub
End Class
