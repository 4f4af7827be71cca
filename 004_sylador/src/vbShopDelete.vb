' Confirms and deletes one shop. A yes/no prompt shows the entered shop number, a Yes calls
' pelmeRa.DeletePlattform.ShopDelete, and either answer closes the form.
Imports System.Data.SqlClient

Imports pelmeRa.Basis
Partial Public Class vbShopDelete
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Select Case MessageBox.Show("Shop " & txtkShop.Text & " wirklich löschen?", "LÖSCHEN", MessageBoxButtons.YesNo)
            Case DialogResult.Yes
                ' The text is passed as typed, with no conversion here, using Variablen.dbString
                ' rather than the DatenbankString used by the update form.
                pelmeRa.DeletePlattform.ShopDelete(Variablen.dbString, txtkShop.Text)
                System.Windows.Forms.MessageBox.Show("Gelöscht")
                Me.Close()
            Case DialogResult.No
                Me.Close()
        End Select

    End Sub
End Class
