' Stand-in for hnEinbindenJTL: the JTL-Wawi program folder with a closing separator, from the appSetting "JTLPfad"
' (default: the program's own folder).
Imports System.Configuration

Namespace hnEinbindenJTL

    Public Class LadePfad
        Public ReadOnly Property _wawiDLL As String
            Get
                Dim pfad As String = ConfigurationManager.AppSettings("JTLPfad")
                If String.IsNullOrEmpty(pfad) Then pfad = AppDomain.CurrentDomain.BaseDirectory
                Return pfad.TrimEnd("/"c, "\"c) & IO.Path.DirectorySeparatorChar
            End Get
        End Property
    End Class

End Namespace
