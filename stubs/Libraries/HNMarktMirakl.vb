' Stand-in for HN.Markt.Mirakl: the models of Mirakl's order list (GET api/orders) with the fields
' the code reads, the list that holds the last answer, and the Truffaut value lists.
Namespace HN.Markt.Mirakl

    Public Class OrderGet

        Public Shared OrderList As List(Of Rootobject)

        Public Shared Sub AddOrderListe(ByVal antwort As Rootobject)
            If OrderList Is Nothing Then OrderList = New List(Of Rootobject)
            OrderList.Add(antwort)
        End Sub

        Public Class Rootobject
            Public Property orders As List(Of Order)
            Public Property total_count As Integer
        End Class

        Public Class Order
            Public Property order_id As String
            Public Property order_state As String
            Public Property created_date As Date
            Public Property customer As Customer
            Public Property customer_notification_email As String
            Public Property order_lines As List(Of OrderLine)
            Public Property payment_type As String
            Public Property payment_workflow As String
            Public Property shipping_price As Decimal
            Public Property total_price As Decimal
        End Class

        Public Class Customer
            Public Property customer_id As String
            Public Property billing_address As Address
            Public Property shipping_address As Address
        End Class

        Public Class Address
            Public Property city As String
            Public Property company As String
            Public Property company_2 As String
            Public Property country As String
            Public Property country_iso_code As String
            Public Property firstname As String
            Public Property lastname As String
            Public Property street_1 As String
            Public Property street_2 As String
            Public Property zip_code As String
        End Class

        Public Class OrderLine
            Public Property offer_sku As String
            Public Property product_title As String
            Public Property price_unit As Decimal
            Public Property quantity As Integer
            Public Property shipping_price As Decimal
        End Class

    End Class

    Public Module modMirakl

        ''' <summary>
        ''' The Truffaut categories as a JTL value list, one per line.
        ''' </summary>
        Public Function returnTruffautCategories() As String
            Return String.Join(vbCrLf, {"Jardin", "Plantes", "Animalerie", "Maison", "Décoration", "Outillage"})
        End Function

        Public Function returnTruffautProductType() As String
            Return String.Join(vbCrLf, {"Plante", "Graine", "Pot", "Terreau", "Accessoire", "Nourriture"})
        End Function

    End Module

End Namespace
