' Stand-in for ChoETL's Fill: a DataTable with a column per public property of the objects.
Imports System.Runtime.CompilerServices

Namespace ChoETL

    Public Module ChoEnumerableEx

        <Extension()>
        Public Sub Fill(ByVal quelle As IEnumerable, ByVal tabelle As DataTable)
            For Each obj As Object In quelle
                If obj Is Nothing Then Continue For
                Dim eigenschaften = obj.GetType().GetProperties().Where(Function(p) p.CanRead AndAlso p.GetIndexParameters().Length = 0).ToList()
                For Each p In eigenschaften
                    If Not tabelle.Columns.Contains(p.Name) Then
                        Dim typ As Type = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                        tabelle.Columns.Add(p.Name, If(typ.IsPrimitive OrElse typ Is GetType(String) OrElse typ Is GetType(Decimal) OrElse typ Is GetType(Date), typ, GetType(String)))
                    End If
                Next
                Dim zeile As DataRow = tabelle.NewRow()
                For Each p In eigenschaften
                    Dim wert As Object = p.GetValue(obj)
                    If wert Is Nothing Then
                        zeile(p.Name) = DBNull.Value
                    ElseIf tabelle.Columns(p.Name).DataType Is GetType(String) Then
                        zeile(p.Name) = wert.ToString()
                    Else
                        zeile(p.Name) = wert
                    End If
                Next
                tabelle.Rows.Add(zeile)
            Next
        End Sub

    End Module

End Namespace
