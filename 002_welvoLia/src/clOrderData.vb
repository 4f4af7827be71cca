''' <summary>
''' Keeps a single program-wide list of Order records. Order is a plain property bag with no logic,
''' and AddOrderList appends an instance to the Shared OrderListe, creating the list on the first
''' call. Every caller shares that one collection, and it stays Nothing until AddOrderList has run
''' once. The list holds object references rather than copies, so a caller can set an Order's
''' properties before or after adding it.
''' </summary>
Public Class clOrderData
    ''' <summary>
    ''' Only AddOrderList assigns this field, so code that reads it before any add must test for
    ''' Nothing. Items keep insertion order, and duplicates are allowed because List(Of T).Add does
    ''' no checks.
    ''' </summary>
    Public Shared OrderListe As List(Of Order)

    ''' <summary>
    ''' Every property is auto-implemented with no validation. A new Order holds defaults until set:
    ''' 0 for Integer and Decimal, Nothing for String, and Date.MinValue for non-nullable Dates such
    ''' as dErstelltOrder.
    ''' </summary>
    Public Class Order

        Public Property kBenutzer As Integer
        Public Property kKunde As Integer
        Public Property cAuftragsNr As String
        Public Property nType As Integer
        Public Property dErstelltOrder As Date
        Public Property kShopauftrag As Integer
        Public Property nBeschreibung As Integer
        Public Property cInet As String
        Public Property cWaehrung As String
        Public Property fFaktor As Decimal
        Public Property kShop As Integer
        Public Property kFirmaHistory As Integer
        Public Property kPlattform As Integer
        Public Property kSpracheOrder As Integer
        Public Property cExterneAuftragsnummer As String
        Public Property nSteuereinstellung As Integer
        Public Property cEbayUsername As String
        Public Property cShopZahlungsmodul As String
        Public Property nHatUpload As Integer
        Public Property fZusatzGewicht As Decimal
        Public Property cVersandlandISO As String
        Public Property cVersandlandBundeslandKuerzel As String
        Public Property cVersandlandWaehrung As String
        Public Property fVersandlandWaehrungFaktor As Decimal
        Public Property kVersandArt As Integer
        Public Property nZahlungszielTage As Integer
        Public Property fSkontoOrder As Decimal
        Public Property nSkontoTage As Integer
        Public Property kVorgangsstatus As Integer
        Public Property nStorno As Integer
        Public Property nKomplettAusgeliefert As Integer
        Public Property nLieferPrioritaet As Integer
        Public Property nPremiumVersand As Integer
        Public Property kRueckhaltegrund As Integer
        Public Property kZahlungsartOrder As Integer
        Public Property kWarenlager As Integer
        Public Property nIstExterneRechnung As Integer
        Public Property nIstReadOnly As Integer
        Public Property nMaxLiefertage As Integer
        Public Property cOutboundId As String
        Public Property kFulfillmentLieferant As Integer
        Public Property cUstId As String
        Public Property nArchiv As Integer
        Public Property nReserviert As Integer
        Public Property nDebitorennrOrder As Integer
        Public Property nAuftragStatus As Integer
        Public Property cKundenAuftragsnummer As String
        Public Property cAmazonServiceLevel As String
        ''' <summary>
        ''' Unlike dErstelltOrder, this Date is nullable, so an unset value is Nothing rather than
        ''' Date.MinValue. kAuftragQuelle and kArtikelKarton follow the same pattern for Integer,
        ''' which lets callers tell an absent value from 0.
        ''' </summary>
        Public Property dExternesErstelldatum As Date?
        Public Property kFarbe As Integer
        Public Property fFinanzierungskosten As Decimal
        Public Property kAuftragQuelle As Integer?
        Public Property nAuftragQuelleAktion As Integer
        Public Property kArtikelKarton As Integer?
        Public Property cKundenNrOrder As String
        Public Property kKundengruppeOrder As Integer
        Public Property kKundenKategorie As Integer
        ''' <summary>
        ''' Several names here pair with similarly named properties above, such as cKundenNr with
        ''' cKundenNrOrder and fSkonto with fSkontoOrder. Each is stored independently, and nothing
        ''' keeps a pair in sync.
        ''' </summary>
        Public Property cKundenNr As String
        Public Property fRabatt As Decimal
        Public Property cNewsletter As String
        Public Property cEbayName As String
        Public Property kBuyer As Integer
        Public Property cGeburtstag As String
        Public Property cWWW As String
        Public Property cSperre As String
        Public Property kKundenGruppe As Integer
        Public Property nZahlungsziel As Integer
        Public Property kSprache As Integer
        Public Property cHerkunft As String
        Public Property cKassenKunde As String
        Public Property cHRNr As String
        Public Property kZahlungsart As Integer
        Public Property nDebitorennr As Integer
        Public Property cSteuerNr As String
        Public Property nKreditlimit As Integer
        Public Property kKundenDrucktext As Integer
        Public Property nMahnstopp As Integer
        Public Property nMahnrhythmus As Integer
        Public Property kFirma As Integer
        Public Property fProvision As Decimal
        Public Property nVertreter As Integer
        Public Property fSkonto As Decimal
        Public Property nSkontoInTagen As Integer
        ''' <summary>
        ''' The RA-prefixed properties and the LA-prefixed ones that follow are parallel sets with
        ''' matching suffixes, such as cRAPLZ and cLAPLZ. No code here copies or links one set to
        ''' the other.
        ''' </summary>
        Public Property kRAInetAdresse As Integer
        Public Property kRAKunde As Integer
        Public Property cRAFirma As String
        Public Property cRAAnrede As String
        Public Property cRATitel As String
        Public Property cRAVorname As String
        Public Property cRAName As String
        Public Property cRAStrasse As String
        Public Property cRAPLZ As String
        Public Property cRAOrt As String
        Public Property cRALand As String
        Public Property cRATel As String
        Public Property cRAZusatz As String
        Public Property cRAAdressZusatz As String
        Public Property cRAPostID As String
        Public Property cRAMobil As String
        Public Property cRAMail As String
        Public Property cRAFax As String
        Public Property cRABundesland As String
        Public Property cRAISO As String
        Public Property nRAStandard As Integer
        Public Property nRATyp As Integer
        Public Property cRAUSTID As String
        Public Property kLAInetAdresse As Integer
        Public Property kLAKunde As Integer
        Public Property cLAFirma As String
        Public Property cLAAnrede As String
        Public Property cLATitel As String
        Public Property cLAVorname As String
        Public Property cLAName As String
        Public Property cLAStrasse As String
        Public Property cLAPLZ As String
        Public Property cLAOrt As String
        Public Property cLALand As String
        Public Property cLATel As String
        Public Property cLAZusatz As String
        Public Property cLAAdressZusatz As String
        Public Property cLAPostID As String
        Public Property cLAMobil As String
        Public Property cLAMail As String
        Public Property cLAFax As String
        Public Property cLABundesland As String
        Public Property cLAISO As String
        Public Property nLAStandard As Integer
        Public Property nLATyp As Integer
        Public Property cLAUSTID As String
    End Class

    ''' <summary>
    ''' Declared without an As clause, so the return type is Object, and because nothing is assigned
    ''' it returns Nothing. Adding the same Order twice stores two entries, and a Nothing argument
    ''' is stored as a Nothing entry.
    ''' </summary>
    Public Shared Function AddOrderList(Bestellung As Order)
        ' The list is created only on the first call. Later calls reuse it, so earlier entries are
        ' kept.
        If OrderListe Is Nothing Then
            OrderListe = New List(Of Order)
        End If

        OrderListe.Add(Bestellung)

    End Function

End Class
