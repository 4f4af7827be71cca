' A form that, when started, reads the active flag and the import flag for the 'duo-spiel' row of
' dbo.SYLADOR_schnittstellen, shows both as status text and runs duoexport when the first flag is
' not "0". Start and Stop swap which button is enabled, and Stop resets the progress bar.
Imports JTLwawiExtern
Imports welvoLia
Imports hn.API
Imports Microsoft.Win32
Imports System.Data.SqlClient
Public Class Automat
    Public WawiVers As String
    Public dbServer As String
    Public dbDatenbank As String
    Public dbUser As String
    Public decrypted As String = ""
    Public duospielaktiv As String
    Public duospielimpakt As String
    Public duospiellbl As String
    Public duospielftp As String
    Public duospieluser As String
    Public duospielpass As String
    Public duospielKdGr As String
    Public duospielkKundenGruppe As Integer
    Public duospielVerz As String
    Public duospielEigenPreis As String
    Public duospielsprache As String
    Public duoSteuer As String
    Public duoFarbe As String
    Public duoMA As String
    Public duoAT As String
    Public duoZAA As String
    Public duoVA As String
    Public lCPUID As String
    Public lORT As String
    Public lPLZ As String
    Public lDUOSPIEL As String
    Public lINTRASTAT As String
    ''' <summary>
    ''' Set once when the form object is created. Every connection opened in cmdStart_Click uses
    ''' this string.
    ''' </summary>
    Public cn As String = Variablen.DatenbankString
    Private Sub Automat_Load(sender As Object, e As EventArgs) Handles Me.Load
        cmdStop.Enabled = False


    End Sub

    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        cmdStart.Enabled = False
        cmdStop.Enabled = True
        Dim sql As String = "SELECT var1, var9 FROM dbo.SYLADOR_schnittstellen WHERE name='duo-spiel'"
        Using conn As New SqlConnection(cn)
            Dim myCommand As New SqlCommand(sql, conn)
            Try
                conn.Open()
                Dim myReader As SqlDataReader = myCommand.ExecuteReader()
                ' If several rows match, the last one wins. If no row matches or the query fails,
                ' both flags keep their earlier values, which are Nothing on the first run.
                While (myReader.Read() = True)
                    duospielaktiv = CStr(myReader(0))
                    duospielimpakt = CStr(myReader(1))
                End While
                myReader.Close()

            Catch ex As Exception
                MessageBox.Show("Error Reading EXPORT DUOSPIEL" & "'" & ex.Message & "'")
                Console.WriteLine(ex.Message)
            End Try
        End Using
        ' In VB string comparison Nothing equals "", not "0". An unread flag is therefore reported
        ' as active.
        If duospielaktiv = "0" Then duospiellbl = "duo-spiel: Inaktiv" Else duospiellbl = "duo-spiel: Aktiv"
        If duospielimpakt = "0" Then duospiellbl &= vbNewLine & "duo-spiel Import: Inaktiv" Else duospiellbl &= vbNewLine & "duo-spiel Import: Aktiv"

        lblStatus.Text = duospiellbl

        ' The export runs synchronously inside the click handler. The bar only jumps to its
        ' maximum after export() returns, with no progress shown in between.
        If duospielaktiv <> "0" Then
            Dim export As New duoexport
            export.export()
            progressSchn.Value = progressSchn.Maximum
        End If


    End Sub
    Private Sub cmdStop_Click(sender As Object, e As EventArgs) Handles cmdStop.Click
        cmdStop.Enabled = False
        ' Stop only resets the buttons and the bar. A running export keeps the UI thread busy, so
        ' this click is handled only after the export returns.
        progressSchn.Value = 0
        cmdStart.Enabled = True

    End Sub


End Class
