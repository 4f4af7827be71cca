' Stand-in for HN.Helpers.Countries: country codes and names computed from .NET's region data.
Imports System.Globalization

Namespace HN.Helpers

    Public Class Countries

        Private Shared Function Regionen() As IEnumerable(Of RegionInfo)
            Dim liste As New List(Of RegionInfo)
            For Each kultur As CultureInfo In CultureInfo.GetCultures(CultureTypes.SpecificCultures)
                Try
                    liste.Add(New RegionInfo(kultur.Name))
                Catch ex As ArgumentException
                End Try
            Next
            Return liste
        End Function

        ''' <summary>
        ''' ISO 3166 alpha-3 to alpha-2, e.g. DEU to DE; an unknown code comes back unchanged.
        ''' </summary>
        Public Shared Function ConvertIsoCode3to2(ByVal iso3 As String) As String
            If String.IsNullOrEmpty(iso3) Then Return ""
            For Each r As RegionInfo In Regionen()
                If String.Equals(r.ThreeLetterISORegionName, iso3, StringComparison.OrdinalIgnoreCase) Then Return r.TwoLetterISORegionName
            Next
            Return iso3
        End Function

        ''' <summary>
        ''' The display name of the country named (English, native name or ISO code); an unknown
        ''' name comes back unchanged.
        ''' </summary>
        Public Shared Function TranslateCountryName(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return ""
            For Each r As RegionInfo In Regionen()
                If String.Equals(r.EnglishName, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(r.NativeName, name, StringComparison.OrdinalIgnoreCase) _
                    OrElse String.Equals(r.ThreeLetterISORegionName, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(r.TwoLetterISORegionName, name, StringComparison.OrdinalIgnoreCase) Then
                    Return r.DisplayName
                End If
            Next
            Return name
        End Function

    End Class

End Namespace
