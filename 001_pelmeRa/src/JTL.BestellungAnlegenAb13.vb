Imports System.Data.SqlClient
Imports System.Data.Common

Partial Public Class JTL

    Public Shared Function spBestellungAnlegenAb13(ByVal dbString As String,
                                                        ByVal kRechnung As Integer,
                                                        ByVal kBenutzer As Integer,
                                                        ByVal kAdresse As Integer,
                                                        ByVal kText As Integer,
                                                        ByVal kKunde As Integer,
                                                        ByVal cBestellNr As String,
                                                        ByVal cTyp As String,
                                                        ByVal cAnmerkung As String,
                                                        ByVal dErstellt As Date,
                                                        ByVal nZahlungsziel As Integer,
                                                        ByVal kVersandArt As Integer,
                                                        ByVal fVersandBruttoPreis As Decimal,
                                                        ByVal fRabatt As Decimal,
                                                        ByVal kInetBestellung As Integer,
                                                        ByVal cVersandInfo As String,
                                                        ByVal dVersandt As String,
                                                        ByVal cIdentCode As String,
                                                        ByVal cBeschreibung As String,
                                                        ByVal cInet As String,
                                                        ByVal dLieferdatum As String,
                                                        ByVal kBestellHinweis As Integer,
                                                        ByVal cErloeskonto As String,
                                                        ByVal cWaehrung As String,
                                                        ByVal fFaktor As Decimal,
                                                        ByVal kShop As Integer,
                                                        ByVal kFirma As Integer,
                                                        ByVal kLogistik As Integer,
                                                        ByVal nPlatform As Integer,
                                                        ByVal kSprache As Integer,
                                                        ByVal fGutschein As Decimal,
                                                        ByVal dGedruckt As String,
                                                        ByVal dMailVersandt As String,
                                                        ByVal cInetBestellnr As String,
                                                        ByVal kZahlungsArt As Integer,
                                                        ByVal kLieferAdresse As Integer,
                                                        ByVal kRechnungsAdresse As Integer,
                                                        ByVal nIGL As Integer,
                                                        ByVal nUSTFrei As Integer,
                                                        ByVal cStatus As String,
                                                        ByVal dVersandMail As String,
                                                        ByVal dZahlungsMail As String,
                                                        ByVal cUserName As String,
                                                        ByVal cVerwendungszweck As String,
                                                        ByVal fSkonto As Decimal,
                                                        ByVal kColor As Integer,
                                                        ByVal nStorno As Integer,
                                                        ByVal cModulID As String,
                                                        ByVal nZahlungsTyp As Integer,
                                                        ByVal nHatUpload As Integer,
                                                        ByVal fZusatzGewicht As Decimal,
                                                        ByVal nKomplettAusgeliefert As Integer,
                                                        ByVal dBezahlt As String,
                                                        ByVal kSplitBestellung As Integer,
                                                        ByVal nGesperrt As Integer,
                                                        ByVal cPUIZahlungsdaten As String,
                                                        ByVal nPrio As Integer,
                                                        ByVal kRueckhalteGrund As Integer,
                                                        ByVal cJfoid As String,
                                                        ByVal kFulfillmentLieferant As Integer,
                                                        ByVal cKundenauftragsnummer As String,
                                                        ByVal cKampagne As String,
                                                        ByVal cKampagneParam As String,
                                                        ByVal cKampagneName As String,
                                                        ByVal cUserAgent As String,
                                                        ByVal cReferrer As String,
                                                        ByVal nMaxLiefertage As Integer,
                                                        ByVal cVersandLandISO As String,
                                                        ByVal cUstID As String) As Object
        ' A new connection object is created on every call. With the default SqlClient pooling,
        ' repeated calls with the same dbString reuse physical connections.
        Dim objConnection As DbConnection = New SqlConnection
        ' Setting ConnectionString only parses the string. A malformed string or unknown keyword
        ' throws here, but no server is contacted until Open further down, so a wrong server or
        ' database name only fails there.
        objConnection.ConnectionString = dbString

        ' The command is typed as the provider-neutral DbCommand but created as a SqlCommand. Its
        ' Parameters collection is therefore a SqlParameterCollection, which is why the
        ' SqlParameter objects added below are accepted and can later be found by name through the
        ' base indexer.
        Dim objCommand As DbCommand = New SqlCommand
        ' With CommandType.StoredProcedure the CommandText is only the procedure name. SqlClient
        ' builds the call itself, and the values never become part of SQL text.
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.CommandText = "spBestellungAnlegen"
        ' Binding the command to a connection that is still closed is allowed. The only
        ' requirement is that the connection is open when ExecuteNonQuery runs, which the Open
        ' call before the Try ensures.
        objCommand.Connection = objConnection

        ' SqlClient passes stored procedure parameters by name. The order of this list need not
        ' match the procedure, but every name must match it exactly. Several differ from the
        ' argument names, for example @cType fed from cTyp and @nUStFrei fed from nUSTFrei.
        objCommand.Parameters.Add(New SqlParameter("@kBestellung", SqlDbType.Int))
        ' The key parameters declared as Int take any VB Integer without overflow. Nothing here
        ' maps 0 to NULL, so a caller passing kRechnung = 0 sends the number 0, and the procedure
        ' decides what a zero key means.
        objCommand.Parameters.Add(New SqlParameter("@kRechnung", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kBenutzer", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kAdresse", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kText", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kKunde", SqlDbType.Int))
        ' For a sized VarChar or Char, SqlClient sends at most Size characters. A 45-character
        ' cBestellNr arrives as its first 40 characters, and the same applies to every other sized
        ' string parameter.
        objCommand.Parameters.Add(New SqlParameter("@cBestellNr", SqlDbType.VarChar, 40))
        ' The Char parameters of length 1 (@cType, @cBeschreibung, @cInet) carry a single
        ' character. A caller value of "AB" is sent as "A".
        objCommand.Parameters.Add(New SqlParameter("@cType", SqlDbType.Char, 1))
        ' @cAnmerkung allows up to 4500 characters, far more than the other text fields. A
        ' 5000-character remark arrives as its first 4500 characters, with no error raised.
        objCommand.Parameters.Add(New SqlParameter("@cAnmerkung", SqlDbType.VarChar, 4500))
        ' SQL datetime starts in 1753, so dErstellt must not be Date.MinValue or any earlier date.
        ' Such a value fails at execution instead of being stored.
        objCommand.Parameters.Add(New SqlParameter("@dErstellt", SqlDbType.DateTime))
        ' TinyInt parameters (@nZahlungsziel, @nPlatform, @nIGL, @nUStFrei, @nStorno,
        ' @nKomplettAusgeliefert, @nPrio) accept only 0 to 255. An Integer outside that range
        ' makes the call fail instead of storing a wrapped value.
        objCommand.Parameters.Add(New SqlParameter("@nZahlungsziel", SqlDbType.TinyInt))
        ' Like the other Int keys, kVersandArt is passed as given. No check against existing
        ' shipping methods happens in this method, so an unknown key only matters if the procedure
        ' rejects it.
        objCommand.Parameters.Add(New SqlParameter("@kVersandArt", SqlDbType.Int))
        ' This Decimal has no precision or scale, so SqlClient derives both from each value. A
        ' shipping price of 4.95 goes out as precision 3, scale 2, and is not held to the 15
        ' decimal places used by @fRabatt below.
        objCommand.Parameters.Add(New SqlParameter("@fVersandBruttoPreis", SqlDbType.Decimal))
        ' Decimal(28, 15) leaves 13 digits before the point and 15 after it. fRabatt, fFaktor,
        ' fGutschein, fSkonto and fZusatzGewicht must stay below 10^13 in magnitude, and only 15
        ' decimal places are kept.
        objCommand.Parameters.Add(New SqlParameter("@fRabatt", SqlDbType.Decimal, 28, 15))
        objCommand.Parameters.Add(New SqlParameter("@kInetBestellung", SqlDbType.Int))
        ' @cVersandInfo, @cIdentCode, @cStatus, @cUserName, @cVerwendungszweck and @cModulID share
        ' the 255-character limit. A 300-character value is sent as its first 255 characters.
        objCommand.Parameters.Add(New SqlParameter("@cVersandInfo", SqlDbType.VarChar, 255))
        ' @dVersandt is a DateTime, but its argument is a String. The value assigned later is the
        ' result of DatumOderNull, so what this parameter receives depends entirely on that
        ' conversion.
        objCommand.Parameters.Add(New SqlParameter("@dVersandt", SqlDbType.DateTime))
        objCommand.Parameters.Add(New SqlParameter("@cIdentCode", SqlDbType.VarChar, 255))
        ' @cBeschreibung and @cInet are Char of length 1 like @cType, so only the first character
        ' of the caller's string is sent.
        objCommand.Parameters.Add(New SqlParameter("@cBeschreibung", SqlDbType.Char, 1))
        objCommand.Parameters.Add(New SqlParameter("@cInet", SqlDbType.Char, 1))
        objCommand.Parameters.Add(New SqlParameter("@dLieferdatum", SqlDbType.DateTime))
        objCommand.Parameters.Add(New SqlParameter("@kBestellHinweis", SqlDbType.Int))
        ' @cErloeskonto keeps at most 64 characters. A longer account string is cut, not rejected.
        objCommand.Parameters.Add(New SqlParameter("@cErloeskonto", SqlDbType.VarChar, 64))
        ' @cWaehrung keeps at most 20 characters.
        objCommand.Parameters.Add(New SqlParameter("@cWaehrung", SqlDbType.VarChar, 20))
        ' @fFaktor uses the same Decimal(28, 15) as @fRabatt, so a factor of 1.0000000000000001
        ' (16 decimals) is sent rounded to 15 places.
        objCommand.Parameters.Add(New SqlParameter("@fFaktor", SqlDbType.Decimal, 28, 15))
        objCommand.Parameters.Add(New SqlParameter("@kShop", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kFirma", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kLogistik", SqlDbType.Int))
        ' @nPlatform is a TinyInt. A platform value of 256 passes the assignment below and only
        ' fails when the command executes.
        objCommand.Parameters.Add(New SqlParameter("@nPlatform", SqlDbType.TinyInt))
        objCommand.Parameters.Add(New SqlParameter("@kSprache", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@fGutschein", SqlDbType.Decimal, 28, 15))
        objCommand.Parameters.Add(New SqlParameter("@dGedruckt", SqlDbType.DateTime))
        objCommand.Parameters.Add(New SqlParameter("@dMailVersandt", SqlDbType.DateTime))
        ' @cInetBestellnr allows 50 characters, while @cBestellNr allows 40. The two order numbers
        ' are therefore limited differently, and a 45-character value survives here but not in
        ' @cBestellNr.
        objCommand.Parameters.Add(New SqlParameter("@cInetBestellnr", SqlDbType.VarChar, 50))
        objCommand.Parameters.Add(New SqlParameter("@kZahlungsArt", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kLieferAdresse", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@kRechnungsAdresse", SqlDbType.Int))
        ' @nIGL and @nUStFrei are TinyInt flags fed from Integer arguments. Any value from 0 to
        ' 255 is accepted unchanged, so the code sends 2 as 2 and does not fold it to 1.
        objCommand.Parameters.Add(New SqlParameter("@nIGL", SqlDbType.TinyInt))
        objCommand.Parameters.Add(New SqlParameter("@nUStFrei", SqlDbType.TinyInt))
        objCommand.Parameters.Add(New SqlParameter("@cStatus", SqlDbType.VarChar, 255))
        objCommand.Parameters.Add(New SqlParameter("@dVersandMail", SqlDbType.DateTime))
        objCommand.Parameters.Add(New SqlParameter("@dZahlungsMail", SqlDbType.DateTime))
        objCommand.Parameters.Add(New SqlParameter("@cUserName", SqlDbType.VarChar, 255))
        objCommand.Parameters.Add(New SqlParameter("@cVerwendungszweck", SqlDbType.VarChar, 255))
        ' @fSkonto uses Decimal(28, 15), so its magnitude must stay below 10^13 like the other
        ' scaled decimals.
        objCommand.Parameters.Add(New SqlParameter("@fSkonto", SqlDbType.Decimal, 28, 15))
        objCommand.Parameters.Add(New SqlParameter("@kColor", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@nStorno", SqlDbType.TinyInt))
        objCommand.Parameters.Add(New SqlParameter("@cModulID", SqlDbType.VarChar, 255))
        ' @nZahlungsTyp and @nHatUpload are declared as Int, not TinyInt, so unlike the other
        ' n-prefixed flags they accept the full Integer range, negative values included.
        objCommand.Parameters.Add(New SqlParameter("@nZahlungsTyp", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@nHatUpload", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@fZusatzGewicht", SqlDbType.Decimal, 28, 15))
        ' @nKomplettAusgeliefert is another TinyInt, with the same 0 to 255 range check at
        ' execution.
        objCommand.Parameters.Add(New SqlParameter("@nKomplettAusgeliefert", SqlDbType.TinyInt))
        objCommand.Parameters.Add(New SqlParameter("@dBezahlt", SqlDbType.DateTime))
        objCommand.Parameters.Add(New SqlParameter("@kSplitBestellung", SqlDbType.Int))
        ' Without a Size, SqlClient derives the length from each value sent. Long strings are
        ' therefore passed whole and not cut as the sized parameters are.
        objCommand.Parameters.Add(New SqlParameter("@cPUIZahlungsdaten", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@nPrio", SqlDbType.TinyInt))
        ' The parameter is spelled @cVersandlandISO, with a lower-case l, while the argument is
        ' cVersandLandISO. The value assignment and the Direction line both use this same
        ' spelling.
        objCommand.Parameters.Add(New SqlParameter("@cVersandlandISO", SqlDbType.VarChar))
        ' @cUstId is an unsized VarChar, so a VAT ID of any length is passed whole.
        objCommand.Parameters.Add(New SqlParameter("@cUstId", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@kRueckhalteGrund", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@nPremium", SqlDbType.TinyInt))
        objCommand.Parameters.Add(New SqlParameter("@cJfoid", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@kFulfillmentLieferant", SqlDbType.Int))
        objCommand.Parameters.Add(New SqlParameter("@cKundenauftragsnummer", SqlDbType.VarChar))
        ' @nIstExterneRechnung is the only Bit parameter. The Integer 0 assigned later is sent as
        ' false.
        objCommand.Parameters.Add(New SqlParameter("@nIstExterneRechnung", SqlDbType.Bit))
        objCommand.Parameters.Add(New SqlParameter("@cKampagne", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@cKampagneParam", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@cKampagneName", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@cUserAgent", SqlDbType.VarChar))
        objCommand.Parameters.Add(New SqlParameter("@cReferrer", SqlDbType.VarChar))
        ' @nMaxLiefertage is an Int, so unlike the TinyInt fields it accepts values above 255, for
        ' example 400 days.
        objCommand.Parameters.Add(New SqlParameter("@nMaxLiefertage", SqlDbType.Int))

        ' Values are assigned by parameter name. A name not added above throws an
        ' IndexOutOfRangeException here, before anything reaches the database.
        objCommand.Parameters("@kRechnung").Value = kRechnung
        objCommand.Parameters("@kBenutzer").Value = kBenutzer
        objCommand.Parameters("@kAdresse").Value = kAdresse
        objCommand.Parameters("@kText").Value = kText
        objCommand.Parameters("@kKunde").Value = kKunde
        objCommand.Parameters("@cBestellNr").Value = cBestellNr
        objCommand.Parameters("@cType").Value = cTyp
        ' A string argument that is Nothing leaves Value as a null reference. SqlClient then
        ' treats the parameter as not supplied, not as SQL NULL, so the procedure must declare a
        ' default for it or the call fails. Pass DBNull.Value for an explicit NULL.
        objCommand.Parameters("@cAnmerkung").Value = cAnmerkung
        ' dErstellt is a Date argument and is assigned directly, unlike the String date arguments
        ' that go through DatumOderNull.
        objCommand.Parameters("@dErstellt").Value = dErstellt
        ' The Integer is stored in Value as a boxed object. The conversion to TinyInt and its
        ' range check happen only at execution, so an out-of-range value is not caught on this
        ' line.
        objCommand.Parameters("@nZahlungsziel").Value = nZahlungsziel
        objCommand.Parameters("@kVersandArt").Value = kVersandArt
        objCommand.Parameters("@fVersandBruttoPreis").Value = fVersandBruttoPreis
        objCommand.Parameters("@fRabatt").Value = fRabatt
        objCommand.Parameters("@kInetBestellung").Value = kInetBestellung
        objCommand.Parameters("@cVersandInfo").Value = cVersandInfo
        ' DatumOderNull is applied to each String date argument. Its return value becomes the
        ' parameter Value unchanged, so any DBNull or date it yields is what the procedure
        ' receives.
        objCommand.Parameters("@dVersandt").Value = DatumOderNull(dVersandt)
        objCommand.Parameters("@cIdentCode").Value = cIdentCode
        objCommand.Parameters("@cBeschreibung").Value = cBeschreibung
        objCommand.Parameters("@cInet").Value = cInet
        ' dLieferdatum takes the same DatumOderNull path as dVersandt.
        objCommand.Parameters("@dLieferdatum").Value = DatumOderNull(dLieferdatum)
        objCommand.Parameters("@kBestellHinweis").Value = kBestellHinweis
        objCommand.Parameters("@cErloeskonto").Value = cErloeskonto
        objCommand.Parameters("@cWaehrung").Value = cWaehrung
        objCommand.Parameters("@fFaktor").Value = fFaktor
        objCommand.Parameters("@kShop").Value = kShop
        objCommand.Parameters("@kFirma").Value = kFirma
        objCommand.Parameters("@kLogistik").Value = kLogistik
        objCommand.Parameters("@nPlatform").Value = nPlatform
        objCommand.Parameters("@kSprache").Value = kSprache
        objCommand.Parameters("@fGutschein").Value = fGutschein
        ' dGedruckt and dMailVersandt both go through DatumOderNull, so each can end up with a
        ' different kind of value from the same string format.
        objCommand.Parameters("@dGedruckt").Value = DatumOderNull(dGedruckt)
        objCommand.Parameters("@dMailVersandt").Value = DatumOderNull(dMailVersandt)
        objCommand.Parameters("@cInetBestellnr").Value = cInetBestellnr
        objCommand.Parameters("@kZahlungsArt").Value = kZahlungsArt
        objCommand.Parameters("@kLieferAdresse").Value = kLieferAdresse
        objCommand.Parameters("@kRechnungsAdresse").Value = kRechnungsAdresse
        objCommand.Parameters("@nIGL").Value = nIGL
        objCommand.Parameters("@nUStFrei").Value = nUSTFrei
        objCommand.Parameters("@cStatus").Value = cStatus
        ' dVersandMail and dZahlungsMail also pass through DatumOderNull before reaching their
        ' DateTime parameters.
        objCommand.Parameters("@dVersandMail").Value = DatumOderNull(dVersandMail)
        objCommand.Parameters("@dZahlungsMail").Value = DatumOderNull(dZahlungsMail)
        objCommand.Parameters("@cUserName").Value = cUserName
        objCommand.Parameters("@cVerwendungszweck").Value = cVerwendungszweck
        objCommand.Parameters("@fSkonto").Value = fSkonto
        objCommand.Parameters("@kColor").Value = kColor
        objCommand.Parameters("@nStorno").Value = nStorno
        objCommand.Parameters("@cModulID").Value = cModulID
        objCommand.Parameters("@nZahlungsTyp").Value = nZahlungsTyp
        objCommand.Parameters("@nHatUpload").Value = nHatUpload
        objCommand.Parameters("@fZusatzGewicht").Value = fZusatzGewicht
        objCommand.Parameters("@nKomplettAusgeliefert").Value = nKomplettAusgeliefert
        ' dBezahlt is the last String date handled through DatumOderNull.
        objCommand.Parameters("@dBezahlt").Value = DatumOderNull(dBezahlt)
        objCommand.Parameters("@kSplitBestellung").Value = kSplitBestellung
        ' cPUIZahlungsdaten goes to an unsized VarChar, so its whole length is sent.
        objCommand.Parameters("@cPUIZahlungsdaten").Value = cPUIZahlungsdaten
        objCommand.Parameters("@nPrio").Value = nPrio
        ' cVersandLandISO is assigned through the spelling @cVersandlandISO used when the
        ' parameter was added.
        objCommand.Parameters("@cVersandlandISO").Value = cVersandLandISO
        ' cUstID is assigned to the parameter spelled @cUstId.
        objCommand.Parameters("@cUstId").Value = cUstID
        ' @nPremium has no matching argument, so every order created through this method gets 0
        ' here.
        objCommand.Parameters("@nPremium").Value = 0
        objCommand.Parameters("@kRueckhalteGrund").Value = kRueckhalteGrund
        objCommand.Parameters("@cJfoid").Value = DBNull.Value
        ' kFulfillmentLieferant is passed as given, so 0 is sent as the number 0.
        objCommand.Parameters("@kFulfillmentLieferant").Value = kFulfillmentLieferant
        objCommand.Parameters("@cKundenauftragsnummer").Value = cKundenauftragsnummer
        ' @nIstExterneRechnung is a Bit with no matching argument. Every order created here is
        ' sent with 0.
        objCommand.Parameters("@nIstExterneRechnung").Value = 0
        objCommand.Parameters("@cKampagne").Value = cKampagne
        objCommand.Parameters("@cKampagneParam").Value = cKampagneParam
        objCommand.Parameters("@cKampagneName").Value = cKampagneName
        objCommand.Parameters("@cUserAgent").Value = cUserAgent
        objCommand.Parameters("@cReferrer").Value = cReferrer
        ' nMaxLiefertage is the last value assigned. Every added parameter except @kBestellung now
        ' has a value, and @kBestellung needs none because it is an output.
        objCommand.Parameters("@nMaxLiefertage").Value = nMaxLiefertage

        ' @kBestellung must be marked Output before execution, or the new order key never comes
        ' back. The Input lines that follow only restate the SqlParameter default, so a parameter
        ' without such a line is still an input.
        objCommand.Parameters("@kBestellung").Direction = ParameterDirection.Output
        objCommand.Parameters("@kRechnung").Direction = ParameterDirection.Input
        objCommand.Parameters("@kBenutzer").Direction = ParameterDirection.Input
        objCommand.Parameters("@kAdresse").Direction = ParameterDirection.Input
        objCommand.Parameters("@kText").Direction = ParameterDirection.Input
        objCommand.Parameters("@kKunde").Direction = ParameterDirection.Input
        objCommand.Parameters("@cBestellNr").Direction = ParameterDirection.Input
        objCommand.Parameters("@cType").Direction = ParameterDirection.Input
        objCommand.Parameters("@cAnmerkung").Direction = ParameterDirection.Input
        objCommand.Parameters("@dErstellt").Direction = ParameterDirection.Input
        objCommand.Parameters("@nZahlungsziel").Direction = ParameterDirection.Input
        objCommand.Parameters("@kVersandArt").Direction = ParameterDirection.Input
        objCommand.Parameters("@fVersandBruttoPreis").Direction = ParameterDirection.Input
        objCommand.Parameters("@fRabatt").Direction = ParameterDirection.Input
        objCommand.Parameters("@cVersandInfo").Direction = ParameterDirection.Input
        objCommand.Parameters("@dVersandt").Direction = ParameterDirection.Input
        objCommand.Parameters("@cIdentCode").Direction = ParameterDirection.Input
        objCommand.Parameters("@cBeschreibung").Direction = ParameterDirection.Input
        objCommand.Parameters("@cInet").Direction = ParameterDirection.Input
        objCommand.Parameters("@dLieferdatum").Direction = ParameterDirection.Input
        objCommand.Parameters("@kBestellHinweis").Direction = ParameterDirection.Input
        objCommand.Parameters("@cErloeskonto").Direction = ParameterDirection.Input
        objCommand.Parameters("@cWaehrung").Direction = ParameterDirection.Input
        objCommand.Parameters("@fFaktor").Direction = ParameterDirection.Input
        objCommand.Parameters("@kShop").Direction = ParameterDirection.Input
        objCommand.Parameters("@kFirma").Direction = ParameterDirection.Input
        objCommand.Parameters("@kLogistik").Direction = ParameterDirection.Input
        objCommand.Parameters("@nPlatform").Direction = ParameterDirection.Input
        objCommand.Parameters("@kSprache").Direction = ParameterDirection.Input
        objCommand.Parameters("@fGutschein").Direction = ParameterDirection.Input
        objCommand.Parameters("@dGedruckt").Direction = ParameterDirection.Input
        objCommand.Parameters("@dMailVersandt").Direction = ParameterDirection.Input
        objCommand.Parameters("@cInetBestellnr").Direction = ParameterDirection.Input
        objCommand.Parameters("@kZahlungsArt").Direction = ParameterDirection.Input
        objCommand.Parameters("@kLieferAdresse").Direction = ParameterDirection.Input
        objCommand.Parameters("@kRechnungsAdresse").Direction = ParameterDirection.Input
        objCommand.Parameters("@nIGL").Direction = ParameterDirection.Input
        objCommand.Parameters("@nUStFrei").Direction = ParameterDirection.Input
        objCommand.Parameters("@cStatus").Direction = ParameterDirection.Input
        objCommand.Parameters("@dVersandMail").Direction = ParameterDirection.Input
        objCommand.Parameters("@dZahlungsMail").Direction = ParameterDirection.Input
        objCommand.Parameters("@cUserName").Direction = ParameterDirection.Input
        objCommand.Parameters("@cVerwendungszweck").Direction = ParameterDirection.Input
        objCommand.Parameters("@fSkonto").Direction = ParameterDirection.Input
        objCommand.Parameters("@kColor").Direction = ParameterDirection.Input
        objCommand.Parameters("@nStorno").Direction = ParameterDirection.Input
        objCommand.Parameters("@cModulID").Direction = ParameterDirection.Input
        objCommand.Parameters("@nZahlungsTyp").Direction = ParameterDirection.Input
        objCommand.Parameters("@nHatUpload").Direction = ParameterDirection.Input
        objCommand.Parameters("@fZusatzGewicht").Direction = ParameterDirection.Input
        objCommand.Parameters("@nKomplettAusgeliefert").Direction = ParameterDirection.Input
        objCommand.Parameters("@dBezahlt").Direction = ParameterDirection.Input
        objCommand.Parameters("@kSplitBestellung").Direction = ParameterDirection.Input
        objCommand.Parameters("@cPUIZahlungsdaten").Direction = ParameterDirection.Input
        objCommand.Parameters("@nPrio").Direction = ParameterDirection.Input
        objCommand.Parameters("@cVersandlandISO").Direction = ParameterDirection.Input
        ' @nPremium and @nIstExterneRechnung keep the fixed values assigned above while being
        ' marked as inputs like the others.
        objCommand.Parameters("@nPremium").Direction = ParameterDirection.Input
        objCommand.Parameters("@kRueckhalteGrund").Direction = ParameterDirection.Input
        objCommand.Parameters("@cUstId").Direction = ParameterDirection.Input
        objCommand.Parameters("@cJfoid").Direction = ParameterDirection.Input
        objCommand.Parameters("@kFulfillmentLieferant").Direction = ParameterDirection.Input
        objCommand.Parameters("@cKundenauftragsnummer").Direction = ParameterDirection.Input
        objCommand.Parameters("@nIstExterneRechnung").Direction = ParameterDirection.Input
        objCommand.Parameters("@cKampagne").Direction = ParameterDirection.Input
        objCommand.Parameters("@cKampagneParam").Direction = ParameterDirection.Input
        objCommand.Parameters("@cKampagneName").Direction = ParameterDirection.Input
        objCommand.Parameters("@cUserAgent").Direction = ParameterDirection.Input
        objCommand.Parameters("@cReferrer").Direction = ParameterDirection.Input
        ' @kInetBestellung has no Direction line of its own and stays an input by default.
        ' @kBestellung remains the only parameter that brings data back.
        objCommand.Parameters("@nMaxLiefertage").Direction = ParameterDirection.Input


        ' The connection is opened only right before execution, keeping it open for the single
        ' round trip.
        objConnection.Open()
        ' Open comes before the Try. If opening fails, the exception propagates at once, and no
        ' Close is attempted on a connection that never opened.
        Try
            ' The rows-affected count returned by ExecuteNonQuery is discarded. No ReturnValue
            ' parameter is declared, so a RETURN code from the procedure is not read. Any server
            ' error or failed conversion, such as a TinyInt above 255, raises an exception here.
            ' The Finally block still closes the connection, and the function then ends without
            ' returning a key.
            objCommand.ExecuteNonQuery()
        Finally
            ' Closing the connection does not clear the output parameter, so @kBestellung can still be
            ' read afterwards.
            objConnection.Close()
        End Try

        ' The key is read only after ExecuteNonQuery has returned, because output parameters are
        ' filled in when the call completes. If the procedure never assigns @kBestellung, this
        ' returns DBNull.Value rather than a number. Otherwise it returns a boxed Integer, so
        ' callers must convert the Object and be ready for DBNull.
        spBestellungAnlegenAb13 = objCommand.Parameters("@kBestellung").Value

    End Function

End Class
