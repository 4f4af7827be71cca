' Test helper: calls a pelmeRa.JTL function with many parameters by name; the ones not named get
' a plain value of their type (0, "", today).
Public Module Aufruf

    Public Function JTL(ByVal name As String, ByVal dbString As String, ParamArray namenUndWerte As Object()) As Object
        Dim methode = GetType(pelmeRa.JTL).GetMethods().Single(Function(m) m.Name = name)
        Dim parameter = methode.GetParameters()
        Dim args(parameter.Length - 1) As Object
        For i As Integer = 0 To parameter.Length - 1
            Dim typ As Type = parameter(i).ParameterType
            args(i) = If(typ Is GetType(String), "", If(typ Is GetType(Date), Date.Today, Activator.CreateInstance(typ)))
        Next
        args(0) = dbString
        For i As Integer = 0 To namenUndWerte.Length - 1 Step 2
            Dim index As Integer = Array.FindIndex(parameter, Function(p) p.Name = CStr(namenUndWerte(i)))
            args(index) = Convert.ChangeType(namenUndWerte(i + 1), parameter(index).ParameterType)
        Next
        Return methode.Invoke(Nothing, args)
    End Function

End Module
