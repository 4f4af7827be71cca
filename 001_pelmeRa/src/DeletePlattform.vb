Imports System.Data.SqlClient

Public Class DeletePlattform

    ''' <summary>
    ''' Deletes a JTL shop with its languages, customer groups and articles, and the sylador rows
    ''' that belong to it: the platform rows of the settings dialog (talravan, Cdiscount,
    ''' TDEU-Halle: var1 = kShop) and their sync settings (those without cSchnittstelleName), the
    ''' marketplace channel rows (MARKT: var3 = kShop) and theirs, its articles and orders. Other
    ''' rows (duo-spiel, intrastat, DROP, whose var3 is a supplier) stay.
    ''' </summary>
    Public Shared Sub ShopDelete(ByVal dbString As String, ByVal kShop As String)
        Dim sql As String() = {
            "DELETE FROM dbo.SYLADOR_tAbgleichConfig WHERE (cSchnittstelleName IS NULL AND cSchnittstelle IN (SELECT name FROM dbo.SYLADOR_schnittstellen WHERE var1 = @kShop AND name IN ('talravan', 'Cdiscount', 'TDEU-Halle'))) OR cSchnittstelleName IN (SELECT name FROM dbo.SYLADOR_schnittstellen WHERE var3 = @kShop AND var2 = 'MARKT')",
            "DELETE FROM dbo.SYLADOR_schnittstellen WHERE (var1 = @kShop AND name IN ('talravan', 'Cdiscount', 'TDEU-Halle')) OR (var3 = @kShop AND var2 = 'MARKT')",
            "DELETE FROM dbo.SYLADOR_tArtikel WHERE kShop = @kShop",
            "DELETE FROM dbo.SYLADOR_tBestellung WHERE kShop = @kShop",
            "DELETE FROM dbo.tArtikelShop WHERE kShop = @kShop",
            "DELETE FROM dbo.tShopSprache WHERE kWebShop = @kShop",
            "DELETE FROM dbo.tShopKundenGruppe WHERE kWebShop = @kShop",
            "DELETE FROM dbo.tShop WHERE kShop = @kShop"}
        Using cn As New SqlConnection(dbString)
            cn.Open()
            For Each befehl As String In sql
                Using cmd As New SqlCommand(befehl, cn)
                    cmd.Parameters.AddWithValue("@kShop", kShop)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Class
